Namespace Global.Ixtelix.EMailUtility

    ''' <summary>
    ''' Checks and splits e-mail address fields. Only the member that the invoice header calls is
    ''' here so far; the rest of Ixtelix.EMailUtility (EmailManager, SMTPSettings) is written with
    ''' the invoice e-mailing.
    ''' </summary>
    Public Module StringValidation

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
