Imports System.Text

Public Module PropertyCollectionExtensions

    ''' <summary>
    ''' These key names are how the stored metadata is found again. Renaming one means entries
    ''' already set on columns or tables are no longer read.
    ''' </summary>
    Private Const extPrpSourceName As String = "Source"
    Private Const extPrpIsFKName As String = "IsFK"
    Private Const extPrpIgnoreAutoFill As String = "IgnoreAutoFill"

    ''' <summary>
    '''     Adds the source.
    ''' </summary>
    ''' <param name="column">The data column.</param>
    ''' <param name="value">The value.</param>
    ''' <param name="index">The index.</param>
    ''' <exception cref="System.ArgumentNullException">column
    ''' or
    ''' prps</exception>
    <Runtime.CompilerServices.Extension()>
    Public Sub AddSource(ByVal column As DataColumn, ByVal value As String, ByVal index As Integer)

        If (column Is Nothing) Then Throw New ArgumentNullException("column")

        Call AddSource(column.ExtendedProperties, value, index)

    End Sub

    ''' <summary>
    '''     Add or update the source.
    ''' </summary>
    ''' <param name="prps">The properties.</param>
    ''' <param name="value">The element value.</param>
    ''' <param name="index">The index.</param>
    ''' <exception cref="System.ArgumentNullException"></exception>
    <Runtime.CompilerServices.Extension()>
    Public Sub AddSource(ByVal prps As PropertyCollection, ByVal value As String, ByVal index As Integer)

        If (prps Is Nothing) Then Throw New ArgumentNullException("prps")

        Try

            ' Get items
            Dim item() As String = GetSourceItems(prps)

            ' Check length
            If (item.Length - 1 < index) Then ReDim Preserve item(index)

            ' Build the new string
            Dim newItem As New StringBuilder()
            ' ReDim Preserve grows the array to index + 1, and the new gap slots stay Nothing,
            ' which Append writes as empty text. For example, stored "A" plus index 2 value
            ' "C" becomes "A;;C". A negative index throws IndexOutOfRangeException here.
            item(index) = value

            ' Add values
            For i As Integer = 0 To item.Length - 1

                ' Add 
                newItem.Append(item(i))

                ' Add separator
                If (i < (item.Length - 1)) Then newItem.Append(";")

            Next

            ' The whole list is rewritten as one ";"-joined string. A value that itself
            ' contains ";" is read back as several entries and shifts the later positions.
            prps.Item(extPrpSourceName) = newItem.ToString()

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ''' <summary>
    '''     Gets the source. By default returns the first source.
    ''' </summary>
    ''' <param name="column">The data column.</param>
    ''' <param name="index">The source index.</param>
    ''' <returns>System.String.</returns>
    ''' <exception cref="System.ArgumentNullException">column
    ''' or
    ''' prps</exception>
    <Runtime.CompilerServices.Extension()>
    Public Function GetSource(ByVal column As DataColumn, ByVal index As Integer) As String

        If (column Is Nothing) Then Throw New ArgumentNullException("column")

        Return GetSource(column.ExtendedProperties, index)

    End Function

    ''' <summary>
    '''     Gets the source. By default returns the first source.
    ''' </summary>
    ''' <param name="prps">The properties.</param>
    ''' <param name="index">The source index.</param>
    ''' <returns>System.String.</returns>
    ''' <exception cref="System.ArgumentNullException"></exception>
    <Runtime.CompilerServices.Extension()>
    Public Function GetSource(ByVal prps As PropertyCollection, ByVal index As Integer) As String

        If (prps Is Nothing) Then Throw New ArgumentNullException("prps")

        ' Get items
        Dim item() As String = GetSourceItems(prps)

        ' Check length
        If (item.Length - 1 < index) Then Return ""

        ' Return value
        Return item(index)

    End Function

    ''' <summary>
    '''     Get the source items.
    ''' </summary>
    ''' <param name="dataTable">The data table.</param>
    ''' <returns>System.String[].</returns>
    Public Function GetSourceItems(ByVal dataTable As DataTable) As String()

        If (dataTable Is Nothing) Then Throw New ArgumentNullException("dataTable")

        Return GetSourceItems(dataTable.ExtendedProperties)

    End Function

    ''' <summary>
    '''     Get the source items.
    ''' </summary>
    ''' <param name="column">The data column.</param>
    ''' <returns>System.String[].</returns>
    Public Function GetSourceItems(ByVal column As DataColumn) As String()

        If (column Is Nothing) Then Throw New ArgumentNullException("column")

        Return GetSourceItems(column.ExtendedProperties)

    End Function

    ''' <summary>
    '''     Get the source items.
    ''' </summary>
    ''' <param name="prps">The property.</param>
    ''' <returns>System.String[].</returns>
    Public Function GetSourceItems(ByVal prps As PropertyCollection) As String()

        If (prps Is Nothing) Then Throw New ArgumentNullException("prps")

        ' An absent or empty entry splits into one empty element, never a zero-length array.
        ' GetSource(prps, 0) therefore returns "" rather than throwing, and AddSource at index
        ' 2 on a fresh collection gives ";;value".
        Dim allItemsCsv As String = ""

        ' Add or get items
        If prps.Contains(extPrpSourceName) Then

            allItemsCsv = prps.Item(extPrpSourceName).ToString()

        Else

            ' Reading has a side effect: when no "Source" entry exists, an empty one is added
            ' here, so even GetSource and ExistsSource leave the key in place.
            prps.Add(extPrpSourceName, allItemsCsv)

        End If

        ' Returns the array
        Return allItemsCsv.Split(";"c)

    End Function

    ''' <summary>
    '''     Checks if the column exists and is not empty.
    ''' </summary>
    ''' <param name="column">The data column.</param>
    ''' <param name="colName">Name of the column.</param>
    ''' <returns><c>true</c> if exists, <c>false</c> otherwise.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ExistsSource(ByVal column As DataColumn, ByVal colName As String) As Boolean

        If (column Is Nothing) Then Throw New ArgumentNullException("column")

        Return ExistsSource(column.ExtendedProperties, colName)

    End Function

    ''' <summary>
    '''     Checks if the column exists and is not empty.
    ''' </summary>
    ''' <param name="prps">The properties.</param>
    ''' <param name="colName">Name of the column.</param>
    ''' <returns><c>true</c> if exists, <c>false</c> otherwise.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ExistsSource(ByVal prps As PropertyCollection, ByVal colName As String) As Boolean

        If (prps Is Nothing) Then Throw New ArgumentNullException("prps")

        ' Matching ignores case using the invariant culture. A blank or whitespace name is
        ' always False, so the empty slots left by gaps never count as a match.
        If (String.IsNullOrWhiteSpace(colName)) Then Return False

        ' Get sources
        Dim sources() As String = GetSourceItems(prps)

        ' Check null
        If (sources Is Nothing) Then Return False

        If (sources.Length = 0) Then Return False

        ' Check match
        Return Not (String.IsNullOrWhiteSpace(sources.Where(Function(itm) String.Equals(colName, itm, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()))

    End Function

    ''' <summary>
    ''' Returns True only when the "IsFK" entry exists and converts to True. A missing entry
    ''' means False.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IsForeignKey(ByVal column As DataColumn) As Boolean

        If (column Is Nothing) Then Throw New ArgumentNullException("column")

        Return GetIsForeignKey(column.ExtendedProperties)

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetIsForeignKey(ByVal prps As PropertyCollection) As Boolean

        If (prps Is Nothing) Then Throw New ArgumentNullException("prps")

        Dim v As Boolean = False

        If prps.Contains(extPrpIsFKName) Then
            ' CBool converts whatever object is stored. SetIsForeignKey stores a Boolean, but
            ' a value put in by other code that cannot be converted throws
            ' InvalidCastException.
            v = CBool(prps.Item(extPrpIsFKName))
        End If

        Return v

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub SetIsForeignKey(ByVal prps As PropertyCollection, ByVal value As Boolean)

        If (prps Is Nothing) Then Throw New ArgumentNullException("prps")

        ' False is kept by removing the key rather than storing False. The key's presence
        ' therefore always means True, and a missing key reads as False.
        If prps.Contains(extPrpIsFKName) Then

            If value Then
                prps.Item(extPrpIsFKName) = value
            Else
                prps.Remove(extPrpIsFKName)
            End If

            Return

        End If

        If value Then
            prps.Add(extPrpIsFKName, value)
        End If

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function IgnoreAutoFill(ByVal column As DataColumn) As Boolean

        If (column Is Nothing) Then Throw New ArgumentNullException("column")

        Return GetIgnoreAutoFill(column.ExtendedProperties)

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetIgnoreAutoFill(ByVal prps As PropertyCollection) As Boolean

        If (prps Is Nothing) Then Throw New ArgumentNullException("prps")

        Dim v As Boolean = False

        If prps.Contains(extPrpIgnoreAutoFill) Then
            ' Same conversion rule as GetIsForeignKey: a stored value that CBool cannot
            ' convert throws InvalidCastException.
            v = CBool(prps.Item(extPrpIgnoreAutoFill))
        End If

        Return v

    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub SetIgnoreAutoFill(ByVal prps As PropertyCollection, ByVal value As Boolean)

        If (prps Is Nothing) Then Throw New ArgumentNullException("prps")

        ' As with IsFK, clearing removes the key, so only True is ever stored by this method.
        If prps.Contains(extPrpIgnoreAutoFill) Then

            If value Then
                prps.Item(extPrpIgnoreAutoFill) = value
            Else
                prps.Remove(extPrpIgnoreAutoFill)
            End If

            Return

        End If

        If value Then
            prps.Add(extPrpIgnoreAutoFill, value)
        End If

    End Sub

End Module
