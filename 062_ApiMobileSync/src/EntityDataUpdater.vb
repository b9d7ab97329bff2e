Imports System.ComponentModel
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data
''' <summary>
''' Klasse zum Aktualisieren von Entitäten (DataRowObjects / Properties)
''' </summary>
Public Class EntityDataUpdater(Of TSrc As {New, INotifyPropertyChanged, ICollection}, TDest As IDataTableObject)

    ''' <summary>
    ''' These are filled by Validate. UpdateData calls Validate first, so they are never read before
    ''' being set.
    ''' </summary>
    Private srcPrps As PropertyDescriptorCollection
    Private destPrps As PropertyDescriptorCollection

    ''' <summary>
    ''' Die Eigenschaften, welche aktualisiert werden
    ''' </summary>
    Private updProps As PropertyDescriptorCollection
    Private keyProp As PropertyDescriptor
    ''' <summary>
    ''' Both date descriptors are set only when CheckDatePropName is not blank. Otherwise they stay
    ''' Nothing and are never read.
    ''' </summary>
    Private srcDateTimeProp As PropertyDescriptor
    Private dstDateTimeProp As PropertyDescriptor

    ''' <summary>
    ''' Erstellt eine neue Instanz dieser Klasse
    ''' </summary>
    ''' <param name="source">Die Daten</param>
    ''' <param name="destination">Die Ziel-Klasse</param>
    ''' <param name="dbLog">Das Datenbank-Logger zum Protokollieren</param>
    Public Sub New(source As TSrc, destination As TDest, dbLog As Api.TechnicalData.DBLogger)

        ' Null arguments are rejected here. Source and Destination stay settable, so Validate
        ' checks them again.
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))
        If destination Is Nothing Then Throw New ArgumentNullException(NameOf(destination))
        If dbLog Is Nothing Then Throw New ArgumentNullException(NameOf(dbLog))
        Me.Source = source
        Me.Destination = destination
        Me._DBLog = dbLog

    End Sub

    ''' <summary>
    ''' Die aktualisierten Quell-Daten.
    ''' </summary>
    Public Property Source As TSrc

    ''' <summary>
    ''' Das Ziel zu welchem die Daten aktualisiert werden
    ''' </summary>
    Public Property Destination As TDest

    ''' <summary>
    ''' Der Update-Mode, welche festgelegt, was im Zielobjekt passiert,
    ''' wenn ein Quell-Datensatz keinem Ziel-Datensatz zugeordnet werden kann.
    ''' </summary>
    Public Property UpdateMode As UpdateMode

    ''' <summary>
    ''' Zusätzliche Eigenschaften, welche gesetzt werden, wenn ein Ziel-Datensatz neu erstellt wird
    ''' Standardmäßig in der Regel nur TourKey und TourToAdrKey, die in der entsprechenden Liste oben ausgewertet werden.
    ''' </summary>
    Public Property AdditionalProperties As Dictionary(Of String, Object)

    ''' <summary>
    ''' The name is looked up in the source properties, ignoring case, and passed unchanged to
    ''' Destination.FindItem.
    ''' </summary>
    Public Property PropNameOfKey As String

    ''' <summary>
    ''' Nothing means all destination properties are updated. An empty array makes validation throw.
    ''' </summary>
    Public Property UpdateProperties As String()

    ''' <summary>
    ''' Name der Eigenschaft, welche das Datum zum Vergleich hat, ob eine Aktualisierung erforderlich ist
    ''' </summary>
    Public Property CheckDatePropName As String

    ''' <summary>
    ''' This is set only through its backing field in the constructor.
    ''' </summary>
    Private ReadOnly Property DBLog As Api.TechnicalData.DBLogger

    ''' <summary>
    ''' Aktualisiert die Daten
    ''' </summary>
    ''' <returns>True, wenn das Update erfolgreich </returns>
    Public Function UpdateData() As Boolean

        ' Every exception, including those from the validators, is rethrown wrapped in an
        ' InvalidOperationException. False is returned only when Validate returns False or the save fails.
        Try
            ' Test uns Protokollierung
            DBLog.InfoFormat(MobileSyncStrings.LogCopyDataUpdateDataFromTo, Source.GetType.Name, Destination.GetType.Name)

            ' Prüfung
            If Not Validate() Then Return False

            ' Aktualisierung der Datensätze
            DBLog.Info(New String("-"c, 80))
            DBLog.Info(MobileSyncStrings.LogCopyDataUpdateRowsStart)
            Dim updatedRows As Integer = 0
            Dim addedRows As Integer = 0
            Dim keyValue As Object
            Dim destRow As IDataRowObject
            Dim upd As Boolean
            For Each srcRow In Source

                ' Zeile im Ziel anhand des Schlüssels suchen
                keyValue = keyProp.GetValue(srcRow)
                ' A row is matched only by the key value. With no match, UpdateMode decides what
                ' happens.
                destRow = Destination.FindItem(PropNameOfKey, keyValue)

                If destRow IsNot Nothing Then
                    If Not String.IsNullOrWhiteSpace(CheckDatePropName) Then
                        ' Both dates are rounded the same way before comparing, so differing
                        ' stored precision does not decide the outcome.
                        Dim srcDate As Date = CDate(srcDateTimeProp.GetValue(srcRow)).RoundMiliseconds(3)

                        Dim destDate As Date = CDate(dstDateTimeProp.GetValue(destRow)).RoundMiliseconds(3)
                        ' Equal dates still update. A row is skipped only when the destination
                        ' date is strictly later, e.g. destination 10:00:00.500 against source
                        ' 10:00:00.400.
                        upd = destDate <= srcDate
                    Else
                        upd = True
                    End If
                    ' A row counts as updated only when CopyData reports True.
                    If upd AndAlso DataHelper.CopyData(srcRow, srcPrps, destRow, updProps, AdditionalProperties, True) Then
                        updatedRows += 1
                    End If
                Else
                    Select Case Me.UpdateMode
                        Case UpdateMode.UpdateOnly
                            ' Nichts machen, obgleich nach dem Entwurf des Programms pausible Daten übergeben würden
                            ' Wenn in der Logdatei dennoch eine Meldung erscheint, wurden die Daten gelöscht oder Schlüsselfelder verändert
                            DBLog.TraceFormat(MobileSyncStrings.LogCopyDataNoRowFoundWithKey, keyValue, PropNameOfKey)
                        Case UpdateMode.UpdateAndAdd
                            ' Es muss eine neue Zeile erzeugt und befüllt werden
                            DBLog.TraceFormat(MobileSyncStrings.LogCopyDataNoRowFoundWithKey, keyValue, PropNameOfKey)
                            DBLog.Trace(MobileSyncStrings.LogCopyDataNewRowCreated)
                            ' A new row is filled from all destination properties, not only from
                            ' UpdateProperties. It is counted whatever CopyData returns.
                            destRow = Destination.AddNew()
                            DataHelper.CopyData(srcRow, srcPrps, destRow, destPrps, AdditionalProperties, False)
                            addedRows += 1
                        Case Else
                            ' Any other mode throws, and the outer handler wraps the exception.
                            Throw New InvalidOperationException(MobileSyncStrings.ErrUnknownUpdateMode)
                    End Select 'Update-Mode
                End If
            Next

            If updatedRows > 0 Then
                DBLog.InfoFormat(MobileSyncStrings.LogCopyDataCountOfRowsUpdated, updatedRows)
            Else
                DBLog.InfoFormat(MobileSyncStrings.LogCopyDataNoRowsUpdated)
            End If
            ' The added count is logged only in the mode that can add rows.
            If UpdateMode = UpdateMode.UpdateAndAdd Then
                If addedRows > 0 Then
                    DBLog.InfoFormat(MobileSyncStrings.LogCopyDataCountOfRowsAdded, addedRows)
                Else
                    DBLog.Info(MobileSyncStrings.LogCopyDataNoRowsAdded)
                End If
            End If

            DBLog.Info(MobileSyncStrings.LogCopyDataUpdateRowsEnd)

            ' Speichern der Daten
            DBLog.Info(MobileSyncStrings.LogCopyDataSaveData)
            ' Save runs even when no row changed. A failed save is logged, and the method
            ' returns False.
            If Destination.Save(False) Then
                DBLog.Info(MobileSyncStrings.LogCopyDataSuccessfully)
            Else
                DBLog.Error(MobileSyncStrings.LogCopyDataFailed)
                Return False
            End If
            Return True

        Catch ex As Exception
            Throw New InvalidOperationException("Fehler beim aktualisieren der Daten", ex)
        End Try

    End Function

    ''' <summary>
    ''' Validiert die Datendaten (Liste und Ziel-Klasse)
    ''' </summary>
    ''' <returns>True, wenn die Daten gültig sind</returns>
    Public Function Validate() As Boolean

        ' Prüfung auf Source und Destination
        Dim retVal As Boolean = True

        ' Both checks run before returning, so a missing source and a missing destination are each
        ' logged.
        If Source Is Nothing Then
            DBLog.Error("Es wurde keine Quell-Liste angegeben.")
            retVal = False
        End If

        If Destination Is Nothing Then
            DBLog.Error("Es wurde keine Ziel-Liste angegeben")
            retVal = False
        End If
        If retVal = False Then Return retVal

        ' Liste, welche in die Zieldaten zu kopieren ist - darf NICHT Empty sein
        If Source.Count = 0 Then
            DBLog.Info("Keine Daten in der Quell-Liste")
            retVal = False
        End If
        If retVal = False Then Return retVal

        ' Properties aus dem Generic Type der Liste und von der Klasse auslesen
        srcPrps = TypeDescriptor.GetProperties(Source.Cast(Of Object)().ElementAt(0).GetType)
        destPrps = TypeDescriptor.GetProperties(Destination.ItemType)

        ' Übergebene Eigenschaften zum Kopieren der Daten
        retVal = ValidateDestProps()
        ' The validators throw on errors instead of returning False. So Validate returns False
        ' only for a missing source or destination, or an empty source.
        If retVal = False Then Return retVal

        ' Key-Property (nach diesem Property sind die Quell-Daten dem Zielobjekt zugeordnet)
        retVal = ValidatePrimaryKeyProp(PropNameOfKey)
        If retVal = False Then Return retVal

        ' Prüfen, ob eine Datums-Eigenschaft vorhanden sind und entsprechen geladen sind. Wenn kein
        ' Proprty-NAme übergeben wurden, wird auch keine Prüfung vorgenommen, ob das Objekt aktualisiert werden soll
        retVal = ValidateCheckDateTimeProp(CheckDatePropName)

        Return retVal

    End Function

    ''' <summary>
    ''' Validiert, ob die Eigenschaften, welche aktualisiert werden sollen tatsächlich in den Properties enthalten sind
    ''' </summary>
    Private Function ValidateDestProps() As Boolean

        Try
            ' Prüfung auf mindestens eine Update-Eigenschaft - warum sollte man die Methode sonst aufrufen
            ' Wenn keine Obejkt-EIgenschaften übergeben wurde, wer dann die (gleichnamigen) Sourcte-Eigenschaften für die
            ' Aktualisierung verwendet
            If UpdateProperties Is Nothing Then
                ' With no names given, every destination property is copied from the same-named
                ' source property.
                updProps = destPrps
            Else
                If UpdateProperties.Length = 0 Then
                    DBLog.Error(MobileSyncStrings.LogCopyDataNoTargetPropSpecified)
                    Throw New InvalidOperationException(MobileSyncStrings.LogCopyDataNoTargetPropSpecified)
                End If
                Me.updProps = DataHelper.ConvertPrpName2PrpDescriptorCol(UpdateProperties, destPrps)

                ' Prüfung, ob die Eigenschaften, welche übergeben wurden, in der Zieldklasse vorhanden sind
                If updProps Is Nothing Then
                    DBLog.Error(MobileSyncStrings.LogCopyDataPropsNotFoundInTargetObj)
                    Throw New InvalidOperationException(MobileSyncStrings.LogCopyDataPropsNotFoundInTargetObj)
                End If
                ' A partial match only warns. Names not found in the destination are simply not
                ' updated.
                If updProps.Count <> UpdateProperties.Length Then
                    DBLog.Warning(MobileSyncStrings.LogCopyDataNotAllPropsFoundInTargetObj)
                End If
            End If
            Return True

        Catch ex As Exception
            ' Exceptions thrown above end up wrapped here, and UpdateData wraps them once more.
            Throw New InvalidOperationException("Fehler beim Prüfen der zu kopierenden Eigenschaften", ex)
        End Try

    End Function

    ''' <summary>
    ''' Validiert das Datum, anhand dessen festgestellt wird, ob ein Ziel-Datensatz akualisiert wird.
    ''' </summary>
    ''' <param name="propertyNameOfKey">Der Name der Eigenschaft, über die festgestellt wird, ob aktualisiert werden soll.</param>
    ''' <returns>True, wenn alle Prüfungen erfolgreich verlaufen sind</returns>
    Private Function ValidatePrimaryKeyProp(propertyNameOfKey As String) As Boolean

        Try
            ' Only the source type is checked for the key. The destination lookup is left to
            ' FindItem.
            Me.keyProp = srcPrps.Find(propertyNameOfKey, True)

            ' Key-Property muss in der Quell-Klasse vorhanden sein
            If keyProp Is Nothing Then
                DBLog.ErrorFormat(MobileSyncStrings.LogCopyDataNoKeyPropFound, propertyNameOfKey)
                Throw New InvalidOperationException(String.Format(MobileSyncStrings.LogCopyDataNoKeyPropFound, propertyNameOfKey))
            End If
            Return True

        Catch ex As Exception
            Throw New InvalidOperationException("Fehler beim Prüfen der Primary Key Eigenschaft", ex)
        End Try

    End Function

    ''' <summary>
    ''' Validiert die Eigenschaften, welche Gültigkeitsdatum enthält, anhand diesem festgestellt wird, ob ein Datensatz aktualisiert wird
    ''' </summary>
    ''' <param name="checkDateTimePrp">Die Eigenschaft, anhand diesem festgestellt wird, ob ein Datensatz aktualisiert wird. Dieser Wert ist optional, wenn nichts übergeben wurde, wird
    ''' der Datensatz immer aktualisiert</param>
    ''' <returns>True, wenn die Prüfung erfolgreich war.</returns>
    Private Function ValidateCheckDateTimeProp(checkDateTimePrp As String) As Boolean

        Try
            ' A blank name skips the date check, so every matched row is copied.
            If Not String.IsNullOrWhiteSpace(checkDateTimePrp) Then
                ' Prüfen, ob Eigenschaft mit Datumswerten

                ' ... in der Quellklasse vorhanden
                srcDateTimeProp = srcPrps.Find(checkDateTimePrp, True)
                If srcDateTimeProp Is Nothing Then
                    DBLog.ErrorFormat(MobileSyncStrings.LogCopyDataNoDatePropFoundInSourceObj, checkDateTimePrp)
                    Throw New InvalidOperationException(String.Format(MobileSyncStrings.LogCopyDataNoDatePropFoundInSourceObj, checkDateTimePrp))
                End If

                ' ... vom Typ Datum
                If srcDateTimeProp.PropertyType IsNot GetType(Date) Then
                    DBLog.ErrorFormat(MobileSyncStrings.LogCopyDataPropertyIsNotOfTypeDate, checkDateTimePrp)
                    Throw New InvalidOperationException(String.Format(MobileSyncStrings.LogCopyDataPropertyIsNotOfTypeDate, checkDateTimePrp))
                End If

                ' ... in der Zielklasse vorhanden
                dstDateTimeProp = destPrps.Find(checkDateTimePrp, True)
                ' The name is looked up separately in each type. Both must have it, ignoring case,
                ' and both must be of type Date.
                If dstDateTimeProp Is Nothing Then
                    DBLog.ErrorFormat(MobileSyncStrings.LogCopyDataNoDatePropFoundInDestinationObj, checkDateTimePrp)
                    Throw New InvalidOperationException(String.Format(MobileSyncStrings.LogCopyDataNoDatePropFoundInDestinationObj, checkDateTimePrp))
                End If

                ' ... und auch vom Typ Datum
                If dstDateTimeProp.PropertyType IsNot GetType(Date) Then
                    DBLog.ErrorFormat(MobileSyncStrings.LogCopyDataPropertyIsNotOfTypeDate, checkDateTimePrp)
                    Throw New InvalidOperationException(String.Format(MobileSyncStrings.LogCopyDataPropertyIsNotOfTypeDate, checkDateTimePrp))
                End If
            End If
            Return True

        Catch ex As Exception
            Throw New InvalidOperationException("Fehler beim Prüfen der DateTime Eigenschaft", ex)
        End Try

    End Function

End Class
