' Extension method that builds a weighing record's full object number and links the record to the
' matching object location by that number.
Imports Api.Balance
Imports Api.Parts
Imports System.Text

''' <summary>
''' Wägedatenerweiterungsmethoden
''' </summary>
Public Module WasteDataExtensions

    ''' <summary>
    ''' Vollständige Objektnummer und den verknüpften Wägeort aktualisieren.
    ''' </summary>
    ''' <param name="wasteData">Wägedaten welche aktualisiert werden soll.</param>
    ''' <param name="objectItems">Alle Objektorte.</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub UpdateObjectNbrFull(wasteData As WasteData, objectItems As ObjectItems)

        If wasteData Is Nothing Then Throw New ArgumentNullException(NameOf(wasteData))

        ' The full number joins waste type key, area code and object number with no separators.
        Dim sb = New StringBuilder

        sb.Append(wasteData.WasteTypeKey)
        sb.Append(wasteData.AreaCode)
        sb.Append(wasteData.ObjectNbr)

        wasteData.ObjectNbrFull = sb.ToString

        ' The match ignores case under the current culture, and the first matching object location
        ' wins.
        Dim objectItem = objectItems.Where(Function(itm) String.Equals(itm.ObjectIDMan, wasteData.ObjectNbrFull, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault

        If objectItem IsNot Nothing Then
            wasteData.ObjectItemKey = objectItem.Key
        Else
            ' The key is cleared when nothing matches, so a key from an earlier, different object
            ' number does not remain.
            wasteData.ObjectItemKey = Nothing
        End If

    End Sub

End Module
