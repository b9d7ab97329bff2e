Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

Namespace Global.Ixtelix.EMailUtility

    ''' <summary>
    ''' Checks and splits e-mail address fields.
    ''' </summary>
    Public Module StringValidation

        Private ReadOnly EMailPattern As New Regex("^[^@\s;,<>""]+@[^@\s;,<>""]+\.[^@\s;,<>"".]{2,}$")

        ''' <summary>
        ''' True for one address of the form name@domain.tld (blanks around it ignored).
        ''' </summary>
        <Extension()>
        Public Function IsEMailStringValid(eMailAdress As String) As Boolean
            If String.IsNullOrWhiteSpace(eMailAdress) Then Return False
            Return EMailPattern.IsMatch(eMailAdress.Trim())
        End Function

        ''' <summary>
        ''' True when the list holds at least one address and every entry that is not blank is a
        ''' valid address (the blank ones are dropped when sending, see EMailAdrStringToArray).
        ''' </summary>
        <Extension()>
        Public Function IsEMailStringValid(eMailAdresses As String()) As Boolean
            If eMailAdresses Is Nothing Then Return False
            Dim entries = eMailAdresses.Where(Function(adr) Not String.IsNullOrWhiteSpace(adr)).ToArray()
            Return entries.Length > 0 AndAlso entries.All(Function(adr) adr.IsEMailStringValid())
        End Function

        ''' <summary>
        ''' Splits a field holding several addresses separated by ";" or ",". The entries are
        ''' trimmed and blank ones dropped: "a@x.ch; b@y.ch;" gives {"a@x.ch", "b@y.ch"}.
        ''' </summary>
        Public Function EMailAdrStringToArray(eMailAdresses As String) As String()
            If String.IsNullOrWhiteSpace(eMailAdresses) Then Return {}
            Return eMailAdresses.Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries) _
                                .Select(Function(adr) adr.Trim()) _
                                .Where(Function(adr) adr.Length > 0).ToArray()
        End Function

    End Module

End Namespace
