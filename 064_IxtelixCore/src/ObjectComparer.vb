' Compares two objects of the same static type property by property using reflection, collecting
' each mismatch as a PropertyDifference. ObjectsAreEqual reduces that list to a Boolean, and
' ObjectDifferenceFormatter turns it into text. Only public readable instance properties without
' index parameters and without IgnoreComparisonAttribute take part. Strings are compared
' ordinally, ignoring case by default, and every other type by Object.Equals.
Imports System.Reflection

''' <summary>
''' Vergleicht Objekte nach ihren Eigenschaftswerten.
''' </summary>
Public Module ObjectComparer

    Public Function GetDifferences(Of T)(obj1 As T, obj2 As T, Optional ignoreCase As Boolean = True) As List(Of PropertyDifference)
        Dim differences As New List(Of PropertyDifference)
        'Überprüfen auf Nothing
        If obj1 Is Nothing AndAlso obj2 Is Nothing Then Return differences
        ' When exactly one side is Nothing, one entry named "<Object>" is returned without
        ' comparing properties, holding the text "Nothing" for the missing side and the object
        ' itself for the other.
        If obj1 Is Nothing OrElse obj2 Is Nothing Then
            Dim d As New PropertyDifference
            d.PropertyName = "<Object>"
            If obj1 Is Nothing Then
                d.Value1 = "Nothing"
            Else
                d.Value1 = obj1
            End If
            If obj2 Is Nothing Then
                d.Value2 = "Nothing"
            Else
                d.Value2 = obj2
            End If
            differences.Add(d)
            Return differences
        End If

        'Vergleichen der einzelnen Eigenschaften
        Dim props As PropertyInfo() = GetType(T).GetProperties(BindingFlags.Instance Or BindingFlags.Public)
        ' Properties come from GetType(T), the static type, so properties that exist only on a
        ' derived runtime type are not compared.
        For Each prop As PropertyInfo In props
            'nur Instanzeigenschaften, die lesbar sind
            If Not prop.CanRead Then Continue For
            ' Indexers would need arguments for GetValue, so they are skipped.
            If prop.GetIndexParameters().Length > 0 Then Continue For
            If prop.GetCustomAttributes(GetType(IgnoreComparisonAttribute), False).Any Then Continue For
            Dim value1 = prop.GetValue(obj1)
            Dim value2 = prop.GetValue(obj2)

            'String-Vergleich der Daten.
            If prop.PropertyType Is GetType(String) Then
                ' Nothing and an empty string count as equal, so Nothing versus "" gives no
                ' difference, and a reported difference shows "" instead of Nothing.
                Dim s1 = TryCast(value1, String)
                Dim s2 = TryCast(value2, String)
                s1 = If(s1 Is Nothing, String.Empty, s1)
                s2 = If(s2 Is Nothing, String.Empty, s2)
                Dim eComp = If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
                If Not String.Equals(s1, s2, eComp) Then
                    'Daten sind nicht deckungsgleich
                    differences.Add(New PropertyDifference With {.PropertyName = prop.Name, .Value1 = s1, .Value2 = s2})
                End If
            ElseIf Not Object.Equals(value1, value2) Then
                'Daten sind nicht deckungsgleich
                differences.Add(New PropertyDifference With {.PropertyName = prop.Name, .Value1 = value1, .Value2 = value2})
            End If
        Next
        Return differences
    End Function

    ''' <summary>
    ''' Also True when both objects are Nothing, because GetDifferences then returns an empty list.
    ''' </summary>
    Public Function ObjectsAreEqual(Of T)(obj1 As T, obj2 As T, Optional ignoreCase As Boolean = True) As Boolean
        Return GetDifferences(obj1, obj2, ignoreCase).Count = 0
    End Function
End Module
