Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Controls
Imports System.Xml.Serialization
Imports Ixtelix.Core
Imports Ixtelix.Core.Settings

''' <summary>
''' Inhalt der Datei WindowsSettings.xml, die WinStateSaver liest und schreibt: Fenstergrössen und
''' Spalteneinstellungen der DataGrids.
''' </summary>
Public Class WindowsSettings

    Public Property Version As Integer

    Public Property WindowPositions As New WindowPositions()

    Public Property DataGridSettings As New DataGridSettings()

    ''' <summary>
    ''' Ordnet die Einträge nach Namespace, Fenster und Name, damit die Datei stabil bleibt.
    ''' </summary>
    Public Sub SetDefaultSort()
        WindowPositions.Sort(Function(a, b) String.Compare(a.NameSpace & "." & a.WindowName, b.NameSpace & "." & b.WindowName, StringComparison.Ordinal))
        DataGridSettings.Sort = "Key"
    End Sub

End Class

''' <summary>
''' Fensterpositionen, je Fenstertyp ein Eintrag.
''' </summary>
Public Class WindowPositions
    Inherits List(Of WindowPosition)

    Public Function Find([nameSpace] As String, windowName As String) As WindowPosition
        Return Me.FirstOrDefault(Function(itm) itm.NameSpace = [nameSpace] AndAlso itm.WindowName = windowName)
    End Function

End Class

''' <summary>
''' Spalteneinstellungen aller DataGrids, je Fenster und DataGrid ein Eintrag.
''' </summary>
Public Class DataGridSettings
    Inherits EditableObjectsExtended(Of DataGridSetting)

    Public Function Find([nameSpace] As String, windowName As String, name As String) As DataGridSetting
        Return Me.FirstOrDefault(Function(itm) itm.NameSpace = [nameSpace] AndAlso itm.WindowName = windowName AndAlso itm.Name = name)
    End Function

End Class

''' <summary>
''' Spalteneinstellungen eines DataGrids.
''' </summary>
Public Class DataGridSetting
    Inherits EditableObjectExtended

    Public Property [NameSpace] As String
    Public Property WindowName As String
    Public Property Name As String

    Public Property Columns As New DataGridColumnSettings()

    ''' <summary>
    ''' Sortierschlüssel für WindowsSettings.SetDefaultSort.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property Key As String
        Get
            Return $"{[NameSpace]}.{WindowName}.{Name}"
        End Get
    End Property

    Public Overrides Sub AcceptChanges()
        Columns.AcceptChanges()
        MyBase.AcceptChanges()
    End Sub

End Class

''' <summary>
''' Die Spalten eines DataGrids, in der Reihenfolge ihres Index.
''' </summary>
Public Class DataGridColumnSettings
    Inherits EditableObjectsExtended(Of DataGridColumnSetting)

    Public Function Find(index As Integer, name As String) As DataGridColumnSetting
        If Not String.IsNullOrWhiteSpace(name) Then Return Me.FirstOrDefault(Function(itm) itm.Name = name)
        Return Me.FirstOrDefault(Function(itm) itm.Index = index)
    End Function

    Public Sub ResetChecked()
        For Each itm In Me
            itm.Checked = False
        Next
    End Sub

    Public Sub ResetDisplayIndex()
        For Each itm In Me
            itm.DisplayIndex = -1
        Next
    End Sub

    Public Sub SetIndex(colSetting As DataGridColumnSetting, index As Integer)
        colSetting.Index = index
    End Sub

    Public Sub SetDisplayIndex(colSetting As DataGridColumnSetting, displayIndex As Integer)
        colSetting.DisplayIndex = displayIndex
    End Sub

    ''' <summary>
    ''' Entfernt die Einträge, deren Index über die Spaltenzahl des DataGrids hinausgeht.
    ''' </summary>
    Public Sub RemoveToManyCols(colCount As Integer)
        For Each itm In Me.Where(Function(col) col.Index >= colCount).ToList()
            Remove(itm)
        Next
    End Sub

    ''' <summary>
    ''' Sorgt dafür, dass die DisplayIndex-Werte 0 bis Count-1 je einmal vorkommen. Gibt True zurück,
    ''' wenn etwas korrigiert werden musste.
    ''' </summary>
    Public Function CheckDisplayIndex() As Boolean
        Dim ordered = Me.OrderBy(Function(itm) If(itm.DisplayIndex < 0, Integer.MaxValue, itm.DisplayIndex)).ThenBy(Function(itm) itm.Index).ToList()
        Dim changed As Boolean = False
        For i As Integer = 0 To ordered.Count - 1
            If ordered(i).DisplayIndex <> i Then
                ordered(i).DisplayIndex = i
                changed = True
            End If
        Next
        Return changed
    End Function

End Class

''' <summary>
''' Breite, Position und Sichtbarkeit einer DataGrid-Spalte.
''' </summary>
Public Class DataGridColumnSetting
    Inherits EditableObjectExtended

    Public Property Index As Integer
    Public Property Name As String
    Public Property DisplayIndex As Integer = -1
    Public Property Value As Double
    Public Property UnitType As DataGridLengthUnitType
    Public Property DesiredValue As Double
    Public Property DisplayValue As Double
    Public Property IsHidden As Boolean

    ''' <summary>
    ''' True, sobald der Eintrag dem DataGrid entspricht (aus dem Grid gelesen); beim Laden der Datei
    ''' zurückgesetzt, damit ApplySettings ihn auf das Grid anwendet.
    ''' </summary>
    <XmlIgnore()>
    Public Property Checked As Boolean

    ''' <summary>
    ''' Schliesst das Übernehmen der Werte aus dem DataGrid ab.
    ''' </summary>
    Public Sub EndEdit()
        Checked = True
        SetHasChanges()
    End Sub

End Class
