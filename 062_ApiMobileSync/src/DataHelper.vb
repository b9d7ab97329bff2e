Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports Api.MobileSync
Imports Api.SQLiteDB
Imports Api.TechnicalData
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data

Namespace Global.Api

    ''' <summary>
    ''' Copies rows between the central tables and the lists of a device's SQLite file, property by
    ''' property of the same name. Values are converted to the target's type; an empty Guid or
    ''' Date.MinValue on the device is Nothing in a nullable central column and the other way round.
    ''' </summary>
    Public NotInheritable Class DataHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The transfer protocol that the copies write to; nothing is logged while it is Nothing.
        ''' </summary>
        Public Shared Property DBLog As DBLogger

        ''' <summary>
        ''' Export: every row of the central table becomes a new item of the device list and is
        ''' written to the device file; the additional properties (e.g. CompanyNr) are set on each.
        ''' Returns the number of rows written.
        ''' </summary>
        Public Shared Function CopyEntityData(Of TDest As New)(source As IDataTableObject, destination As ObservableCollection(Of TDest),
                                                               db As BaseSQLiteDB, additionalProperties As Dictionary(Of String, Object)) As Integer
            DBLog?.InfoFormat(MobileSyncStrings.LogCopyDataFromTo, source.ItemType.Name, GetType(TDest).Name)
            Dim srcPrps = TypeDescriptor.GetProperties(source.ItemType)
            Dim destPrps = TypeDescriptor.GetProperties(GetType(TDest))
            Dim count = 0
            For Each srcRow In source
                Dim item As New TDest
                CopyData(srcRow, srcPrps, item, destPrps, additionalProperties, False)
                destination.Add(item)
                db.InsertOrReplace(item)
                count += 1
            Next
            db.Commit()
            LogCount(count, MobileSyncStrings.LogCopyDataCountOfRowsCopied, MobileSyncStrings.LogCopyDataNoRowsCopied)
            Return count
        End Function

        ''' <summary>
        ''' Import: the device rows that have no central row with the same values in keyProps are
        ''' added to the central table, which is then saved.
        ''' </summary>
        Public Shared Function CopyEntityData(Of TSrc, TDest As IDataTableObject)(source As IEnumerable(Of TSrc), destination As TDest, ParamArray keyProps As String()) As Integer
            Return CopyEntityData(Of TSrc, TDest)(source, destination, keyProps, Nothing, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' Import as above. The additional properties (e.g. ProtocolKey, DeviceKey) are set on each
        ''' added row; autoNumberProp, when given, numbers the added rows on from the highest value
        ''' in the table; a foreign key of an added row that points at the rows of relatedRows'
        ''' table but finds none there is cleared. Returns the number of rows added.
        ''' </summary>
        Public Shared Function CopyEntityData(Of TSrc, TDest As IDataTableObject)(source As IEnumerable(Of TSrc), destination As TDest, keyProps As String(),
                                                                                 additionalProperties As Dictionary(Of String, Object), autoNumberProp As String,
                                                                                 relatedRows As IDataTableObject) As Integer
            DBLog?.InfoFormat(MobileSyncStrings.LogCopyDataFromTo, GetType(TSrc).Name, destination.ItemType.Name)
            Dim srcPrps = TypeDescriptor.GetProperties(GetType(TSrc))
            Dim destPrps = TypeDescriptor.GetProperties(destination.ItemType)
            Dim keyPrps = ConvertPrpName2PrpDescriptorCol(keyProps, destPrps)
            If keyPrps Is Nothing OrElse keyPrps.Count <> keyProps.Length Then Throw New InvalidOperationException(MobileSyncStrings.ErrPropNotFoundInSourceList)

            Dim autoNrPrp = If(String.IsNullOrWhiteSpace(autoNumberProp), Nothing, destPrps.Find(autoNumberProp, True))
            Dim autoNr = 0
            If autoNrPrp IsNot Nothing Then
                DBLog?.TraceFormat(MobileSyncStrings.LogCopyDataAutonumberColumn, autoNrPrp.Name)
                autoNr = destination.Cast(Of Object).Select(Function(row) CInt(If(autoNrPrp.GetValue(row), 0))).DefaultIfEmpty(0).Max()
            End If

            Dim added = 0
            Dim skipped = 0
            For Each srcRow In source
                If FindRow(destination, keyPrps, srcRow, srcPrps) IsNot Nothing Then
                    skipped += 1
                    Continue For
                End If
                Dim destRow = destination.AddNew()
                CopyData(srcRow, srcPrps, destRow, destPrps, additionalProperties, False)
                If autoNrPrp IsNot Nothing Then
                    autoNr += 1
                    SetValue(destRow, autoNrPrp, autoNr, False)
                End If
                If relatedRows IsNot Nothing Then ClearMissingReferences(destRow, destPrps, relatedRows)
                added += 1
            Next
            LogCount(added, MobileSyncStrings.LogCopyDataCountOfRowsCopied, MobileSyncStrings.LogCopyDataNoRowsCopied)
            LogCount(skipped, MobileSyncStrings.LogCopyDataCountOfRowsSkipped, MobileSyncStrings.LogCopyDataNoRowsSkipped)

            DBLog?.Info(MobileSyncStrings.LogCopyDataSaveData)
            If Not destination.Save(False) Then
                DBLog?.Error(MobileSyncStrings.LogCopyDataFailed)
                Throw New InvalidOperationException(MobileSyncStrings.LogCopyDataFailed)
            End If
            DBLog?.Info(MobileSyncStrings.LogCopyDataSuccessfully)
            Return added
        End Function

        ''' <summary>
        ''' Copies the values of the writable data properties of dest from the same-named properties
        ''' of src, then sets the additional properties. With onlyChanged only values that differ
        ''' are set. Returns True when a value was set.
        ''' </summary>
        Public Shared Function CopyData(src As Object, srcPrps As PropertyDescriptorCollection, dest As Object, destPrps As PropertyDescriptorCollection,
                                        additionalProperties As Dictionary(Of String, Object), onlyChanged As Boolean) As Boolean
            Dim changed = False
            For Each destPrp As PropertyDescriptor In destPrps
                If destPrp.IsReadOnly OrElse Not IsDataType(destPrp.PropertyType) Then Continue For
                Dim srcPrp = srcPrps.Find(destPrp.Name, True)
                If srcPrp Is Nothing OrElse Not IsDataType(srcPrp.PropertyType) Then Continue For
                changed = SetValue(dest, destPrp, srcPrp.GetValue(src), onlyChanged) Or changed
            Next
            If additionalProperties IsNot Nothing Then
                Dim allPrps = TypeDescriptor.GetProperties(dest)
                For Each itm In additionalProperties
                    Dim destPrp = allPrps.Find(itm.Key, True)
                    If destPrp IsNot Nothing AndAlso Not destPrp.IsReadOnly Then changed = SetValue(dest, destPrp, itm.Value, onlyChanged) Or changed
                Next
            End If
            Return changed
        End Function

        ''' <summary>
        ''' The descriptors of the named properties that exist; Nothing when none does.
        ''' </summary>
        Public Shared Function ConvertPrpName2PrpDescriptorCol(propNames As String(), prps As PropertyDescriptorCollection) As PropertyDescriptorCollection
            Dim found = propNames.Select(Function(name) prps.Find(name, True)).Where(Function(prp) prp IsNot Nothing).ToArray()
            If found.Length = 0 Then Return Nothing
            Return New PropertyDescriptorCollection(found)
        End Function

        Private Shared Function SetValue(row As Object, prp As PropertyDescriptor, value As Object, onlyChanged As Boolean) As Boolean
            Dim newValue = ConvertValue(value, prp.PropertyType)
            If onlyChanged AndAlso Equals(prp.GetValue(row), newValue) Then Return False
            prp.SetValue(row, newValue)
            Return True
        End Function

        Private Shared Function ConvertValue(value As Object, targetType As Type) As Object
            Dim baseType = If(Nullable.GetUnderlyingType(targetType), targetType)
            Dim isNullable = baseType IsNot targetType OrElse Not targetType.IsValueType
            If value Is Nothing OrElse IsDBNull(value) Then
                Return If(isNullable, Nothing, Activator.CreateInstance(targetType))
            End If
            If isNullable AndAlso (Guid.Empty.Equals(value) OrElse Date.MinValue.Equals(value)) Then Return Nothing
            If baseType.IsEnum Then Return [Enum].ToObject(baseType, value)
            If baseType Is GetType(Guid) Then Return If(TypeOf value Is Guid, value, New Guid(value.ToString()))
            Return Convert.ChangeType(value, baseType, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function IsDataType(type As Type) As Boolean
            Dim baseType = If(Nullable.GetUnderlyingType(type), type)
            Return baseType.IsPrimitive OrElse baseType.IsEnum OrElse baseType Is GetType(String) OrElse baseType Is GetType(Date) OrElse
                baseType Is GetType(Decimal) OrElse baseType Is GetType(Guid)
        End Function

        ''' <summary>
        ''' The first row whose key properties hold the source row's values (dates to the
        ''' millisecond).
        ''' </summary>
        Private Shared Function FindRow(destination As IDataTableObject, keyPrps As PropertyDescriptorCollection, srcRow As Object, srcPrps As PropertyDescriptorCollection) As Object
            Dim values = keyPrps.Cast(Of PropertyDescriptor).Select(Function(prp) ConvertValue(srcPrps.Find(prp.Name, True)?.GetValue(srcRow), prp.PropertyType)).ToArray()
            For Each row In destination
                Dim i = 0
                Dim same = True
                For Each prp As PropertyDescriptor In keyPrps
                    same = SameValue(prp.GetValue(row), values(i))
                    If Not same Then Exit For
                    i += 1
                Next
                If same Then Return row
            Next
            Return Nothing
        End Function

        Private Shared Function SameValue(value1 As Object, value2 As Object) As Boolean
            If TypeOf value1 Is Date AndAlso TypeOf value2 Is Date Then
                Return CDate(value1).RoundMiliseconds(3) = CDate(value2).RoundMiliseconds(3)
            End If
            Return Equals(value1, value2)
        End Function

        ''' <summary>
        ''' Clears each foreign key of row that refers to the table of relatedRows and finds no row
        ''' there.
        ''' </summary>
        Private Shared Sub ClearMissingReferences(row As Object, prps As PropertyDescriptorCollection, relatedRows As IDataTableObject)
            Dim relTable = relatedRows.ItemType.GetCustomAttributes(GetType(EntityClassMetadataAttribute), True).Cast(Of EntityClassMetadataAttribute).FirstOrDefault()?.TableName
            For Each prp As PropertyDescriptor In prps
                Dim meta = TryCast(prp.Attributes(GetType(EntityMemberMetadataAttribute)), EntityMemberMetadataAttribute)
                If prp.IsReadOnly OrElse meta Is Nothing OrElse Not meta.IsForeignKey OrElse Not String.Equals(meta.PkTableName, relTable, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim value = prp.GetValue(row)
                If value IsNot Nothing AndAlso relatedRows.FindItem(meta.PkFieldName, value) Is Nothing Then
                    DBLog?.TraceFormat(MobileSyncStrings.LogCopyDataValueRemoved, prp.Name, value)
                    SetValue(row, prp, Nothing, False)
                End If
            Next
        End Sub

        Private Shared Sub LogCount(count As Integer, countText As String, noneText As String)
            If count > 0 Then
                DBLog?.InfoFormat(countText, count)
            Else
                DBLog?.Info(noneText)
            End If
        End Sub

    End Class

End Namespace
