Imports System.Collections.ObjectModel

''' <summary>
''' Die Klasse stellt die benötigen Methoden zur Verfügung, um die Abhängigkeiten zu ermitteln.
''' Als Ergebnis erhält man die Tabelleninfos, um die Sortierung (Löschen bzw. Kopieren) durchführen zu können.
''' </summary>
Public Module DependencySorting

#Region "Private variables"
    Private iterationCount As Integer
    ''' <summary>
    ''' Module-level state shared by every caller. iterationTables holds the names on the current
    ''' path below the root table and is cleared before each root is walked.
    ''' </summary>
    Private iterationTables As New List(Of String)


#End Region

#Region " Methods "
    ''' <summary>
    ''' Ermittelt die Tabellen, die keine Fremdschlüssel haben.
    ''' </summary>
    ''' <param name="dbInfo">Die zugrundeliegenden DatabaseInfo.</param>
    ''' <returns>Die Liste der Tabellen, die keine FK-Verweise haben.</returns>
    Public Function GetTablesWithoutRelations(dbInfo As DatabaseInfo) As List(Of ShemaTable)
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        ' A table counts as unrelated when GetForeignKeys returns Nothing or an empty collection
        ' for its name.
        Return (From itm In dbInfo.ShemaTables Where DependencySorting.HasRelations(dbInfo, itm) = False).ToList
    End Function

    Private Function HasRelations(dbInfo As DatabaseInfo, table As ShemaTable) As Boolean
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        If table Is Nothing Then
            Throw New ArgumentNullException(NameOf(table))
        End If

        Dim fkList As ReadOnlyCollection(Of ForeignKey)

        fkList = dbInfo.GetForeignKeys(table.Name)
        If fkList IsNot Nothing AndAlso fkList.Count > 0 Then Return True

        Return False
    End Function

#Region "Dependencies"
    Public Function FindDependentTables(dbInfo As DatabaseInfo, tableName As String) As List(Of ShemaTable)
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        ' Whitespace-only names are rejected too, with ArgumentNullException rather than
        ' ArgumentException.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        Dim shmTbl As ShemaTable
        Dim result As New List(Of ShemaTable)


        shmTbl = dbInfo.ShemaTables.Find(tableName)
        If shmTbl Is Nothing Then
            Throw New InvalidOperationException(String.Format("Die Tabelle {0} konnte nicht gefunden werden.", tableName))
        End If

        ' IsPKTable ignores foreign keys from a table to itself, so a table referenced only by
        ' itself takes the single-entry branch.
        If DependencySorting.IsPKTable(dbInfo, tableName) Then
            Dim tblList As New List(Of ShemaTable)
            tblList.Add(shmTbl)
            Return DependencySorting.GetHierarchy(dbInfo, tblList)
        Else
            ' Wenn die Tabelle keine PK-Tabelle ist, keine weitere Abhängigkeit
            shmTbl.HierarchyGrpNr = 1
            ' These values are written onto the ShemaTable object held by dbInfo and stay there
            ' for later calls.
            shmTbl.HierarchyLevel = 1
            shmTbl.SortedByDependency = 1
            result.Add(shmTbl)
            Return result
        End If
    End Function
#Region "GetHierarchy"
    ''' <summary>
    ''' Ermitteln der Hierarchie ausgehend von den Tabellen ohne FK-Verweise (nicht FK-Tabelle ist).
    ''' </summary>
    ''' <param name="dbInfo"></param>
    ''' <returns></returns>
    Public Function GetHierarchy(dbInfo As DatabaseInfo) As List(Of ShemaTable)
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        ' Ermitteln aller Tabellen, die selbst keine Fremdschlüssel haben.
        Dim tblList As List(Of ShemaTable)
        ' Self-referencing tables count as roots here, since foreign keys pointing back to the
        ' same table are ignored.
        tblList = DependencySorting.GetIsNotFKTables(dbInfo)

        Return GetHierarchy(dbInfo, tblList)
    End Function

    ''' <summary>
    ''' Ermitteln aller nicht Abhängigen Tabelle (keine FK-Tabellen).
    ''' Ausgehend von dieser Tabellenmenge, werden alle abhängigen Tabellen ermittelt.
    ''' </summary>
    ''' <param name="tableList"></param>
    ''' <param name="dbInfo"></param>
    ''' <returns></returns>
    Private Function GetHierarchy(dbInfo As DatabaseInfo,
                                  tableList As List(Of ShemaTable)) As List(Of ShemaTable)
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        Dim itm As ShemaTable
        Dim curSort As Integer = 0
        Dim grpNr As Integer = 0
        Dim result As New List(Of ShemaTable)

        ' Each root gets its own group number and the next sort number before its dependents are
        ' walked.
        For Each itm In tableList     ' Die Tabelle hat keinen FK-Verweis (PK-Verweis möglich)
            curSort += 1
            grpNr += 1
            itm.HierarchyGrpNr = grpNr
            itm.HierarchyLevel = 1      ' Alle PK-Tabellen haben die Ebene 1
            itm.SortedByDependency = curSort
            result.Add(itm)


            ' The visited set is per root, so a table reachable from two roots is walked again and
            ' the later root updates its level and sort number.
            iterationCount = 0
            iterationTables.Clear()
            ' False means the root has no dependent tables. Level 0 marks it and keeps it out of
            ' the level renumbering below.
            If Not GetHierarchy(dbInfo, itm, result, curSort, 1, grpNr) Then
                itm.HierarchyLevel = 0
            End If
        Next

        ' Absolute Sortierungsnummer herstellen
        Dim num As Integer = 0
        ' OrderBy buffers and keys every element before yielding the first, so rewriting
        ' SortedByDependency inside the loop does not disturb the order. Revisited tables can
        ' share or skip numbers, and this turns them into 1..n, e.g. 1, 3, 3, 7 becomes 1, 2, 3,
        ' 4, with ties keeping list order.
        For Each itm In (From t In result
                         Order By t.SortedByDependency)
            num += 1
            itm.SortedByDependency = num
        Next

        Dim allIterator As Integer
        Dim curLevel As Integer = 0
        ' Compacts the used levels into consecutive numbers and leaves level 0 as it is, e.g.
        ' levels 0, 1, 1, 3, 4 become 0, 1, 1, 2, 3.
        For Each itm In (From c In result
                         Order By c.HierarchyLevel)
            If itm.HierarchyLevel = 0 Then
                Continue For
            End If

            If curLevel <> itm.HierarchyLevel Then
                curLevel = itm.HierarchyLevel
                allIterator += 1
            End If

            itm.HierarchyLevel = allIterator
        Next

        ' The returned order is whatever ShemaTable's default comparison gives.
        result.Sort()
        Return result
    End Function

    ''' <summary>
    ''' Ermittlung rekursiv alle abhängigen Tabellen für die gegebene Tabelle
    ''' </summary>
    ''' <param name="dbInfo"></param>
    ''' <param name="tbl">Tabelle</param>
    ''' <param name="result">Bisher ermittelte Tabellenmenge</param>
    ''' <returns>Ergebnis der aktiven Operation</returns>
    Private Function GetHierarchy(dbInfo As DatabaseInfo,
                                  tbl As ShemaTable,
                                  result As List(Of ShemaTable),
                                  ByRef curSort As Integer,
                                  level As Integer,
                                  grpNr As Integer) As Boolean

        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        If tbl Is Nothing Then
            Throw New ArgumentNullException(NameOf(tbl))
        End If

        If result Is Nothing Then
            Throw New ArgumentNullException(NameOf(result))
        End If

        iterationCount += 1
        Dim notFkTbls As List(Of ShemaTable)

        ' A table already on the current path returns False at once. This is what stops a
        ' cycle of foreign keys from recursing forever.
        If iterationTables.Contains(tbl.Name) Then
            Return False
        Else
            iterationTables.Add(tbl.Name)
        End If

        notFkTbls = DependencySorting.GetFKTables(dbInfo, tbl)
        If notFkTbls.Count > 0 Then

            For Each itm In notFkTbls

                ' curSort is ByRef, so numbers keep rising across the whole walk of every root. A
                ' table met twice takes the later number.
                curSort += 1
                ' Gruppenzuordnung
                If itm.HierarchyGrpNr <= 0 Then
                    ' Only an unset group (0 or less) is filled, so a table keeps the first group
                    ' it was given, including one left from an earlier call.
                    itm.HierarchyGrpNr = grpNr
                End If

                ' Die max Tiefe des PK-Tables ermitteln
                If itm.HierarchyLevel > 0 Then
                    ' A table that already has a level is placed one below its deepest referenced
                    ' table, e.g. PK tables at levels 1 and 3 give level 4.
                    Dim pkTables As List(Of ShemaTable)
                    Dim max As Integer = 0
                    pkTables = DependencySorting.GetPKTables(dbInfo, itm)
                    For Each pkTbl In pkTables
                        If pkTbl.HierarchyLevel > max Then
                            max = pkTbl.HierarchyLevel
                        End If
                    Next

                    itm.HierarchyLevel = max + 1

                    If max > level Then
                    End If
                Else
                    ' First visit: one level below the table that led here.
                    itm.HierarchyLevel = level + 1
                End If

                itm.SortedByDependency = curSort
                ' Added only once, even when several PK tables lead to it. Later visits only
                ' update its fields.
                If result.Contains(itm) = False Then
                    ' Nur neue Einträge hinzufügen.
                    ' Achtung: Mehrere PK-Tabellen möglich !
                    '          Nur die erste bzw. jeweils einmal
                    result.Add(itm)
                End If

                ' The return value is ignored, because the nested walk matters only for the fields
                ' it sets.
                DependencySorting.GetHierarchy(dbInfo, itm, result, curSort, level + 1, grpNr)
            Next

            ' True only when tbl has at least one dependent table.
            iterationTables.Remove(tbl.Name)
            Return True
        End If

        iterationTables.Remove(tbl.Name)
        Return False
    End Function
#End Region

#Region "GetIsNotFKTables / GetIsNotPKTables"
    Public Function GetIsNotFKTables(dbInfo As DatabaseInfo) As List(Of ShemaTable)
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        Dim result As New List(Of ShemaTable)


        For Each table In dbInfo.ShemaTables

            ' A table whose only foreign keys point at itself is returned as independent.
            If DependencySorting.IsFKTable(dbInfo, table.Name) = False Then
                result.Add(table)
            End If
        Next

        result.Sort()

        Return result
    End Function

    ''' <summary>
    ''' Ermitteln der Tabellen ohne PK-Verweise (keine PK-Tabelle)
    ''' </summary>
    ''' <returns></returns>
    Public Function GetIsNotPKTables(dbInfo As DatabaseInfo) As List(Of ShemaTable)
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        Dim result As New List(Of ShemaTable)

        For Each table In dbInfo.ShemaTables
            ' A table referenced only by its own foreign keys is returned as not referenced.
            If DependencySorting.IsPKTable(dbInfo, table.Name) = False Then
                result.Add(table)
            End If
        Next

        result.Sort()
        Return result

    End Function
#End Region

#Region "IsFK / IsPK Table"
    ''' <summary>
    ''' Prüft ob die Tabelle ein FK-Table ist.
    ''' </summary>
    ''' <param name="tblName">Tabellenname</param>
    ''' <returns>Flag FK-Table</returns>
    ''' <remarks>Die Flag impliziert das es eine PK-Tabelle gibt.</remarks>
    Private Function IsFKTable(dbInfo As DatabaseInfo, tblName As String) As Boolean
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        ' Foreign keys from a table to itself are skipped. Table names match ignoring case under
        ' the current culture.
        Return (From itm In dbInfo.ForeignKeys
                Where itm.PKTableName <> itm.FKTableName _
                 AndAlso
                 String.Equals(itm.FKTableName, tblName, StringComparison.CurrentCultureIgnoreCase)).Count > 0
    End Function

    ''' <summary>
    ''' Prüft ob die Tabelle ein PK-Table ist.
    ''' </summary>
    ''' <param name="tblName">Tabellenname</param>
    ''' <returns>Flag PK-Table</returns>
    Friend Function IsPKTable(dbInfo As DatabaseInfo, tblName As String) As Boolean
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        Return (From itm In dbInfo.ForeignKeys
                 Where itm.PKTableName <> itm.FKTableName _
                  AndAlso
                  String.Equals(itm.PKTableName, tblName, StringComparison.CurrentCultureIgnoreCase)).Count > 0
    End Function
#End Region

#Region "GetPKTables / GetFKTables"
    ''' <summary>
    ''' Ermitteln der FK-Tabellen basierend auf der zu bearbeitenden (PK-)Tabelle
    ''' </summary>
    ''' <param name="pkTable"></param>
    ''' <returns></returns>
    Private Function GetFKTables(dbInfo As DatabaseInfo,
                                 pkTable As ShemaTable) As List(Of ShemaTable)
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        If pkTable Is Nothing Then
            Throw New ArgumentNullException(NameOf(pkTable))
        End If

        Dim tbl As ShemaTable
        Dim result As New List(Of ShemaTable)

        Dim fkNames As List(Of String)

        If dbInfo.ForeignKeys.Count = 0 Then
            Return result
        End If

        fkNames = (From itm In dbInfo.ForeignKeys
                   Where itm.FKTableName <> itm.PKTableName _
                    AndAlso
                    String.Equals(itm.PKTableName, pkTable.Name, StringComparison.CurrentCultureIgnoreCase)
                   Select itm.FKTableName).ToList

        If fkNames Is Nothing Then
            Return result
        End If

        If fkNames.Count = 0 Then
            Return result
        End If

        ' Several foreign keys from the same table yield one entry. Names not found in ShemaTables
        ' are dropped.
        For Each itm In fkNames
            tbl = dbInfo.ShemaTables.Find(itm)
            If tbl Is Nothing = False AndAlso result.Contains(tbl) = False Then
                result.Add(tbl)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Ermitteln der PK-Tabellen basierend auf der zu bearbeitenden (FK-)Tabelle
    ''' </summary>
    ''' <param name="fkTable"></param>
    ''' <returns></returns>
    Private Function GetPKTables(dbInfo As DatabaseInfo,
                                 fkTable As ShemaTable) As List(Of ShemaTable)
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        If fkTable Is Nothing Then
            Throw New ArgumentNullException(NameOf(fkTable))
        End If

        Dim tbl As ShemaTable
        Dim result As New List(Of ShemaTable)

        Dim pkNames As List(Of String)

        If dbInfo.ForeignKeys.Count = 0 Then
            Return result
        End If

        pkNames = (From itm In dbInfo.ForeignKeys
                   Where itm.PKTableName <> itm.FKTableName _
                    AndAlso
                    String.Equals(itm.FKTableName, fkTable.Name, StringComparison.CurrentCultureIgnoreCase)
                   Select itm.PKTableName).ToList

        If pkNames Is Nothing Then
            Return result
        End If

        If pkNames.Count = 0 Then
            Return result
        End If

        ' Several foreign keys to the same table yield one entry. Names not found in ShemaTables
        ' are dropped.
        For Each itm In pkNames
            tbl = dbInfo.ShemaTables.Find(itm)
            If tbl Is Nothing = False AndAlso result.Contains(tbl) = False Then
                result.Add(tbl)
            End If
        Next

        Return result
    End Function
#End Region

#End Region
#End Region
End Module
