''' <summary>
''' Makes a copy of a document type that is not the default. Long localized names are shortened, and
''' each non-blank name gets the prefix "(Kopie)". The copy is registered with the source type's
''' manager and returned.
''' </summary>
Public Module DocTypeExtensions

	<Runtime.CompilerServices.Extension()> _
	Public Function CopyDocType(ByVal DocType As DocType) As DocType
		If DocType Is Nothing Then
            Throw New ArgumentNullException("DocType")
		End If

        Dim d As DocType
        d = DocType.ShallowCopy(Of DocType)()
        ' Only one type is the default, so the copy of the default is not.
        d.IsDefaultType = False

        If Not String.IsNullOrWhiteSpace(d.DocNameD) Then
            ' A name longer than 23 characters keeps its first 22 characters plus its last one.
            ' For example, a 30-character name keeps characters 0 to 21 and character 29, giving
            ' 23 characters. The 7-character prefix then brings it to 30.
            If d.DocNameD.Length > 23 Then
                d.DocNameD = d.DocNameD.Remove(22, d.DocNameD.Length - 23)
            End If
            d.DocNameD = "(Kopie)" & d.DocNameD
        End If

        If Not String.IsNullOrWhiteSpace(d.DocNameF) Then
            If d.DocNameF.Length > 23 Then
                d.DocNameF = d.DocNameF.Remove(22, d.DocNameF.Length - 23)
            End If
            d.DocNameF = "(Kopie)" & d.DocNameF
        End If

        If Not String.IsNullOrWhiteSpace(d.DocNameI) Then
            If d.DocNameI.Length > 23 Then
                d.DocNameI = d.DocNameI.Remove(22, d.DocNameI.Length - 23)
            End If
            d.DocNameI = "(Kopie)" & d.DocNameI
        End If

        If Not String.IsNullOrWhiteSpace(d.DocNameE) Then
            If d.DocNameE.Length > 23 Then
                d.DocNameE = d.DocNameE.Remove(22, d.DocNameE.Length - 23)
            End If
            d.DocNameE = "(Kopie)" & d.DocNameE
        End If

        ' The copy is added to the manager's DocTypes collection, so the caller receives a type
        ' that is already registered.
        DocType.Manager.DocTypes.Add(d)
        Return d
    End Function

End Module
