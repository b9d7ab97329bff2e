' ErrorMsgDictionary is a string-keyed collection of ErrorMsg that merges other dictionaries
' without overwriting and renders all entries as multi-line text. Entries are printed in the
' dictionary's enumeration order.
Imports System.Text
Imports System.Runtime.Serialization

<Serializable()>
Public Class ErrorMsgDictionary
    Inherits Dictionary(Of String, Ixtelix.Core.ErrorMsg)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Dictionary restores its contents through this ISerializable constructor, so without it
    ''' deserializing this subclass would fail.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Existing keys win: if both dictionaries hold key "Name", the entry already here is kept and
    ''' the incoming one is skipped silently.
    ''' </summary>
    Public Overloads Sub AddRange(ByVal dictionary As ErrorMsgDictionary)
        If dictionary Is Nothing Then
            Throw New ArgumentNullException("dictionary")
        Else
            For Each kvp As KeyValuePair(Of String, Ixtelix.Core.ErrorMsg) In dictionary
                If Not ContainsKey(kvp.Key) Then
                    Add(kvp.Key, kvp.Value)
                End If
            Next
        End If
    End Sub

    Public Function CreateErrorText() As String
        If Count = 0 Then
            Return String.Empty
        Else
            Dim sb As New StringBuilder

            For Each kvp As KeyValuePair(Of String, ErrorMsg) In Me

                With sb

                    ' Type-level messages print bare. A property message becomes, for example, "-
                    ' Email: required", or "- required" when no display name resolves.
                    If kvp.Value.PropertyDescriptor Is Nothing Then
                        .AppendLine(kvp.Value.Message)
                    Else
                        Dim displayName As String = kvp.Value.GetDisplayName
                        If Not String.IsNullOrWhiteSpace(displayName) Then
                            .Append("- " & displayName & ": ")
                        Else
                            .Append("- ")
                        End If
                        .AppendLine(kvp.Value.Message)
                    End If
                End With
            Next
            Return sb.ToString
        End If
    End Function

End Class
