' Saves PrinterSettings as text and restores them: SettingToString binary-serializes the object
' and Base64-encodes the bytes, and SettingFromString reverses both steps through a binder that
' accepts only System.Drawing.Printing types from the PrinterSettings assembly and primitives,
' enums or String from the core library.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Public Module PrinterSettingsExtensions

    ''' <summary>
    ''' Ottiene la rappresentazione serializzata dell'oggetto passato in stringa
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <See>http://stackoverflow.com/questions/84430/how-do-i-serialize-a-printersettings-object-to-a-string-using-the-.net-framework</See>
    Public Function SettingToString(settings As PrinterSettings) As String

        ' A Nothing input gives Nothing, which SettingFromString also returns for a null or blank
        ' string, so an absent value stays absent through the round trip.
        If settings Is Nothing Then Return Nothing
        Dim formatter As New BinaryFormatter()
        Using stream As New MemoryStream()
            formatter.Serialize(stream, settings)
            Return Convert.ToBase64String(stream.ToArray())
        End Using
    End Function


    ''' <summary>
    ''' Converte la stringa base64 passata (ovvero la rappresentazione del tipo PrinterSettings serializzato)
    ''' in tipo PrinterSettings
    ''' </summary>
    ''' <param name="base64"></param>
    ''' <remarks>
    ''' <See>http://stackoverflow.com/questions/84430/how-do-i-serialize-a-printersettings-object-to-a-string-using-the-.net-framework</See>
    ''' </remarks>
    Public Function SettingFromString(base64 As String) As PrinterSettings
        If String.IsNullOrWhiteSpace(base64) Then Return Nothing

        ' Bad Base64, a type the binder rejects or a result that is not PrinterSettings all end in
        ' the catch and give Nothing instead of an exception.
        Try
            Dim formatter As New BinaryFormatter()
            formatter.Binder = New PrinterSettingsBinder()
            Using stream As New MemoryStream(Convert.FromBase64String(base64))
                Return DirectCast(formatter.Deserialize(stream), PrinterSettings)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Limita la deserializzazione ai soli tipi delle impostazioni di stampa
    ''' </summary>
    Private NotInheritable Class PrinterSettingsBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim printingAssembly = GetType(PrinterSettings).Assembly
            Dim coreAssembly = GetType(String).Assembly
            ' Only the simple assembly name is compared, so the version, culture and public key
            ' token recorded in the stream do not affect the match.
            Dim asmName As String = New Reflection.AssemblyName(assemblyName).Name
            Dim found As Type = Nothing

            If asmName = printingAssembly.GetName().Name Then
                found = printingAssembly.GetType(typeName, False)
                If found IsNot Nothing AndAlso found.Namespace = "System.Drawing.Printing" Then Return found
            ElseIf asmName = coreAssembly.GetName().Name Then
                found = coreAssembly.GetType(typeName, False)
                If found IsNot Nothing AndAlso (found.IsPrimitive OrElse found.IsEnum OrElse found Is GetType(String)) Then Return found
            End If

            ' Any type not returned above, including one from another assembly, stops
            ' deserialization with this exception.
            Throw New SerializationException("Tipo non consentito: " & typeName)
        End Function
    End Class
End Module
