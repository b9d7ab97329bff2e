Imports System.Globalization

''' <summary>
''' Schreibt Werte als SQL-Literale, für Anweisungen, deren Werte nur als Text übergeben werden.
''' </summary>
Public Module SqlSringHelper

    ''' <summary>
    ''' Gibt den Wert als SQL-Literal des angegebenen Typs zurück. Nothing und DBNull geben NULL; ein
    ''' leerer Text gibt den leeren Wert des Typs (0, False, Guid.Empty, ''), bei einem Datum NULL.
    ''' Texte werden in einfache Hochkommas gesetzt, darin enthaltene Hochkommas verdoppelt.
    ''' </summary>
    Public Function SqlGetValueString(value As Object, type As Type) As String
        If type Is Nothing Then type = If(value Is Nothing, GetType(String), value.GetType())
        type = If(Nullable.GetUnderlyingType(type), type)
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return "NULL"

        Dim text As String = TryCast(value, String)
        If text IsNot Nothing AndAlso text.Length = 0 AndAlso type IsNot GetType(String) Then
            If type Is GetType(Date) OrElse type Is GetType(DateTimeOffset) Then Return "NULL"
            If type Is GetType(Byte()) Then Return "NULL"
            value = Activator.CreateInstance(type)
        End If

        If type Is GetType(String) OrElse type Is GetType(Char) Then
            Return "'" & Convert.ToString(value, CultureInfo.InvariantCulture).Replace("'", "''") & "'"
        ElseIf type Is GetType(Guid) Then
            Dim g As Guid = If(TypeOf value Is Guid, DirectCast(value, Guid), Guid.Parse(value.ToString()))
            Return "'" & g.ToString() & "'"
        ElseIf type Is GetType(Boolean) Then
            Dim b As Boolean
            If TypeOf value Is String AndAlso Not Boolean.TryParse(DirectCast(value, String), b) Then
                b = Convert.ToInt32(value, CultureInfo.InvariantCulture) <> 0
            Else
                b = Convert.ToBoolean(value, CultureInfo.InvariantCulture)
            End If
            Return If(b, "1", "0")
        ElseIf type Is GetType(Date) Then
            Return "'" & Convert.ToDateTime(value, CultureInfo.InvariantCulture).ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture) & "'"
        ElseIf type Is GetType(Byte()) Then
            Return "0x" & BitConverter.ToString(DirectCast(value, Byte())).Replace("-", "")
        ElseIf type.IsEnum Then
            Return Convert.ToInt64(value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
        Else
            Return Convert.ToString(Convert.ChangeType(value, type, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
        End If
    End Function

End Module
