Imports System.ComponentModel
Imports System.Text

''' <summary>
''' Record einer TempFile-Line
''' </summary>
''' <remarks></remarks>
Public Class ImpTempFileRecord

    ''' <summary>
    ''' The column list is shared by all records and is filled only once.
    ''' </summary>
    Public Sub New()
        If prps Is Nothing Then
            prps = TypeDescriptor.GetProperties(GetType(ImpTempFileRecord))
        End If
    End Sub

#Region "Properties"


    ''' <summary>
    ''' Shared column list: it sets which properties are written and read, and in what order.
    ''' TypeDescriptor returns only public properties, so the Friend SumCount and ContFound are
    ''' never written, and a record read back has SumCount 1 and ContFound False. ReadHeaderLine
    ''' replaces this list, and the new list applies to every record and to header lines written
    ''' later in the process.
    ''' </summary>
    Private Shared prps As PropertyDescriptorCollection

    Friend Shared ReadOnly Property Properties As PropertyDescriptorCollection
        Get
            If prps Is Nothing Then
                prps = TypeDescriptor.GetProperties(GetType(ImpTempFileRecord))
            End If
            Return prps
        End Get
    End Property

    Public Property OrigObjId As String

    ''' <summary>
    ''' ObjektNummer mit Buchungsnummer
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjectNbrFull As String

    ''' <summary>
    ''' ObjektNummer ohne Buchungsnummer
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjectNbr As String

    ''' <summary>
    ''' Gebiet 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AreaCode As String

    ''' <summary>
    ''' Fraktionsschlüssel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WasteTypeKey As String

    ''' <summary>
    ''' Befüllung C/L
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FillType As String = "C"

    ''' <summary>
    ''' Bruttogewicht
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GrossWheight As Single

    ''' <summary>
    ''' Nettogewicht
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NetWheight As Single

    ''' <summary>
    ''' Taragewicht
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TareWheight As Single

    Public Property NetWheightRnd As Single

    ''' <summary>
    ''' Fehlercode
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ErrorCode As ImpErrorCodes

    ''' <summary>
    ''' Fehlercode des Originalrecords von SAP
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ErrorCodeOri As String

    ''' <summary>
    ''' Abfahrt
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartTime As Date = New Date(1900, 1, 1)

    ''' <summary>
    ''' Datum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property [Date] As Date = New Date(1900, 1, 1)

    ''' <summary>
    ''' Zeit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Time As Date = New Date(1900, 1, 1)

    ''' <summary>
    ''' Kilometerstand Start
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KmStart As Single

    ''' <summary>
    ''' Kilometerstad Ende
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KmEnd As Single

    ''' <summary>
    ''' Geo-Position
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GeoPos As String

    ''' <summary>
    ''' GPS-Datum und -Zeit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GPSDate As Date = New Date(1900, 1, 1)

    ''' <summary>
    ''' Volleinfuhr = 1, 
    ''' Teileinfuhr = 4, 
    ''' Tarevorgabe = 8
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>aus: SAP T96F7.KOLLY_MODE</remarks>
    Public Property KollyMode As Integer

    ''' <summary>
    ''' Gebunden = 1, 
    ''' Ungebunden = 2, 
    ''' Sperrholz = 3, 
    ''' Restholz = 4, 
    ''' Sägemehl = 5, 
    ''' Asbest = 7
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>aus: SAP T96F7.KOLLY_FLAG</remarks>
    Public Property KollyFlag As Integer

    ''' <summary>
    ''' Berechnungs-Status
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Z.B. "Anzahl:3" wnn kein XXXXX-Record geliefert wir aber mehrere Records am gleichen Tag vorhanden sind
    ''' Der XXXXX-Record wird dann mit N - Records auf den das zutrifft in error gehen</remarks>
    Public Property CalcStatus As String

    ''' <summary>
    ''' Validierungs-Status von AVR wo verfügbar
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Beim import immer True wegen keiner API-TU für die Validierung</remarks>
    Public Property AVRStatus As Boolean

#Region "OnlyFoundKeys"

    ''' <summary>
    ''' PK des Objektes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Gefunden anhand Objectnbr</remarks>
    Public Property ObjectItemKey As Guid

    ''' <summary>
    ''' Datum, wann der Satz online gesendet wurde
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SentOnlineDate As Date = New Date(1900, 1, 1)

    ''' <summary>
    ''' PK des PKW's
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CarKey As Guid

    ''' <summary>
    ''' PK der Tour(-Stop)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Gefunden anhand des Datums oder Objektnbr</remarks>
    Public Property TourKey As Guid

    ''' <summary>
    ''' PK der Adresse des Auftraggebers
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Gefunden anhand Objectnbr</remarks>
    Public Property InvAdressKey As Guid

    ''' <summary>
    ''' PK des Kontaktes des Auftraggebers dem die Balance zugeordnet wird
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Gefunden anhand Objectnbr</remarks>
    Public Property InvAdressContactKey As Guid

    ''' <summary>
    ''' PK der Adresse des Auftragnehmers
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PlaceAdressKey As Guid

    ''' <summary>
    ''' PK des Kontaktes beim Empfänger
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PlaceAdressContactKey As Guid
#End Region

    ''' <summary>
    ''' Status des Lesens + Verarbeitens der Daten
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>false = noch nicht gelesen, true = schon gelsen</remarks>
    Public Property ReadStatus As Boolean = False

    ''' <summary>
    ''' Anzahl der Einfügungen des Satzes, wirk nur vom KOp-xxx-Satz hochgezählt
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property SumCount As Integer = 1

    ''' <summary>
    ''' ContCode gefunden
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property ContFound As Boolean
#End Region

#Region "methods"

    ''' <summary>
    ''' Fields are joined without separators. Invariant formats keep the result independent of
    ''' culture: NetWheightRnd 12.5 gives "12.5", Date becomes MM/dd/yyyy and Time becomes HH:mm:ss.
    ''' Only the date part of Date and the time part of Time are used.
    ''' </summary>
    Public Function CreateCheckSum() As String
        Dim sb As New StringBuilder
        sb.Append(WasteTypeKey)
        sb.Append(AreaCode)
        sb.Append(ObjectNbr)
        sb.Append(NetWheightRnd.ToString("G", Globalization.NumberFormatInfo.InvariantInfo))
        sb.Append([Date].ToString("d", Globalization.DateTimeFormatInfo.InvariantInfo))
        sb.Append(Time.ToString("T", Globalization.DateTimeFormatInfo.InvariantInfo))
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns False only when the CanNotInsert flag is set; other error flags still allow
    ''' insertion.
    ''' </summary>
    Public Function CanInsert() As Boolean
        If ErrorCode.HasFlag(ImpErrorCodes.CanNotInsert) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The record's values for the protocol, each as "Name: value" when withNames is set.
    ''' </summary>
    Friend Function GetLogText(withNames As Boolean) As String
        Return String.Join(", ", Properties.Cast(Of PropertyDescriptor).Select(
                           Function(prp) If(withNames, prp.Name & ": ", "") & Convert.ToString(prp.GetValue(Me))))
    End Function

    ''' <summary>
    ''' The lookup ignores case and searches the current shared columns, so a property missing from
    ''' the last header read returns Nothing.
    ''' </summary>
    Friend Shared Function GetProperty(name As String) As PropertyDescriptor
        Return Properties.Find(name, True)
    End Function

    ''' <summary>
    ''' Erzeugt eine TextLine aus den angegebnen prps
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function CreateHeaderLine() As String
        Dim sb As New StringBuilder
        If prps Is Nothing Then
            prps = TypeDescriptor.GetProperties(GetType(ImpTempFileRecord))
        End If
        ' Each name is followed by the delimiter, so the line ends with one; ReadHeaderLine trims
        ' it off.
        For Each prpDescriptor As PropertyDescriptor In prps
            sb.Append(prpDescriptor.Name)
            sb.Append(ImpTempFile.Delimiter)
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Header einlesen und columns im Record zuweisen
    ''' </summary>
    ''' <param name="textLine"></param>
    ''' <returns></returns>
    ''' <remarks>return Method wäre nicht nötig, da Record static ist</remarks>
    Friend Shared Function ReadHeaderLine(textLine As String, delimiter As Char) As PropertyDescriptorCollection
        If String.IsNullOrWhiteSpace(textLine) Then
            Throw New ArgumentException(BalanceImpStrings.ExTextLineIsEmpty, NameOf(textLine))
        End If
        If prps Is Nothing Then
            prps = TypeDescriptor.GetProperties(GetType(ImpTempFileRecord))
        End If
        ' TrimEnd drops the trailing delimiter so no empty column name is looked up. Every
        ' remaining name must match a public property, ignoring case, or an exception is thrown.
        ' The result replaces the shared columns.
        prps = ConvertPrpName2PrpDescriptorCol(textLine.TrimEnd(delimiter).Split(delimiter), TypeDescriptor.GetProperties(GetType(ImpTempFileRecord)))
        Return prps
    End Function

    ''' <summary>
    ''' Werte in Textline generieren
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CreateLine() As String
        Dim sb As New StringBuilder
        Dim val As Object
        ' Fields follow the shared columns in order. Dates use the sortable "s" format
        ' (yyyy-MM-ddTHH:mm:ss), which ReadLine parses with the invariant culture. Nothing writes
        ' an empty field. Every field, including the last, ends with the delimiter.
        For Each prpDescriptor As PropertyDescriptor In Me.prps
            val = prpDescriptor.GetValue(Me)
            If prpDescriptor.PropertyType Is GetType(Date) Then
                sb.Append(CDate(val).ToString("s", Globalization.DateTimeFormatInfo.InvariantInfo))
            Else
                If val IsNot Nothing Then
                    sb.Append(val.ToString)
                End If
            End If
            sb.Append(ImpTempFile.Delimiter)
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Nutzdaten einlesen
    ''' </summary>
    ''' <param name="textLine"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ReadLine(textLine As String) As ImpTempFileRecord
        If String.IsNullOrWhiteSpace(textLine) Then
            Throw New ArgumentException(BalanceImpStrings.ExTextLineIsEmpty, NameOf(textLine))
        End If
        ' Values map to the shared columns by position, so the header must have been read first.
        ' The trailing delimiter yields one extra empty element, which is ignored. A line with
        ' fewer fields than columns throws an index exception.
        Dim vals = textLine.Split(ImpTempFile.Delimiter)
        Dim i As Integer = 0
        For Each prpDescriptor As PropertyDescriptor In Me.prps
            If prpDescriptor.PropertyType Is GetType(Date) Then
                Dim d As Date
                ' A date that does not parse throws, naming the value, the property and the
                ' 1-based column.
                If Date.TryParse(vals(i), Globalization.DateTimeFormatInfo.InvariantInfo, Globalization.DateTimeStyles.None, d) Then
                    prpDescriptor.SetValue(Me, d)
                Else
                    Throw New InvalidOperationException(String.Format(BalanceImpStrings.ExValueCanNotConvert2Date, vals(i), prpDescriptor.Name, i + 1))
                End If
            Else
                ' The property's TypeConverter parses the text under the current culture, which
                ' matches the ToString in CreateLine. A file must therefore be read under the
                ' culture it was written in.
                prpDescriptor.SetValue(Me, prpDescriptor.Converter.ConvertFromString(vals(i)))
            End If
            i += 1
        Next
        ' The record is filled in place and returned for chaining.
        Return Me
    End Function

#Region "Shared Function(s)"

    Private Shared Function ConvertPrpName2PrpDescriptorCol(prpNames() As String, prpDcrptCol As PropertyDescriptorCollection) As PropertyDescriptorCollection
        If prpNames Is Nothing Then Throw New ArgumentNullException(NameOf(prpNames))
        If prpDcrptCol Is Nothing Then Throw New ArgumentNullException(NameOf(prpDcrptCol))
        If prpNames.Length = 0 Then Return Nothing
        If prpDcrptCol.Count = 0 Then Return Nothing

        Dim lst As New List(Of PropertyDescriptor)
        ' The result follows the order of the file's header, not the declaration order in the
        ' class.
        For Each prpName In prpNames
            Dim prp As PropertyDescriptor = prpDcrptCol.Find(prpName, True)
            If prp IsNot Nothing Then
                lst.Add(prp)
            Else
                Throw New InvalidOperationException(String.Format(BalanceImpStrings.ExColNameIsNotAProperty, prpName))
            End If
        Next
        ' The collection is created read-only.
        Return New PropertyDescriptorCollection(lst.ToArray, True)

    End Function


#End Region

#End Region
End Class
