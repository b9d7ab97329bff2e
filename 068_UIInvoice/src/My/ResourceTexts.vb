' Texts that the invoice views read through x:Static from clr-namespace My.Resources.
Namespace Global.My.Resources

    ''' <summary>
    ''' Button and info texts of the invoice main control.
    ''' </summary>
    Public NotInheritable Class Invoice

        ''' <summary>
        ''' The private constructor leaves only the shared properties, which the XAML reads by
        ''' member name, so renaming one breaks its x:Static reference.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property BtnDetailSearch As String = "Positionen suchen"
        Public Shared ReadOnly Property BtnDetailSearchToolTip As String = "Positionen in allen Dokumenten suchen"
        Public Shared ReadOnly Property BtnLockDoc As String = "Abschliessen"
        Public Shared ReadOnly Property BtnLockBillingDoc As String = "Verrechnen"
        Public Shared ReadOnly Property BtnCopyInvoice As String = "Kopieren"
        ''' <summary>
        ''' The placeholder needs a Date passed through String.Format, and it renders as two-digit
        ''' day.month.year followed by 24-hour hours:minutes.
        ''' </summary>
        Public Shared ReadOnly Property HeaderCreationDateInfo As String = "Erstellt: {0:dd.MM.yyyy HH:mm}"
        ''' <summary>
        ''' This uses the same date format as the creation info, filled with the print time.
        ''' </summary>
        Public Shared ReadOnly Property HeaderPrintInfo As String = "Gedruckt: {0:dd.MM.yyyy HH:mm}"
        Public Shared ReadOnly Property HeaderAccDeliveredInfo As String = "An die Buchhaltung übergeben: {0:dd.MM.yyyy HH:mm}"

    End Class

    ''' <summary>
    ''' Captions of the invoice footer.
    ''' </summary>
    Public NotInheritable Class Strings

        ''' <summary>
        ''' The private constructor again allows only shared access from XAML.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' These captions are fixed German texts, returned the same under every UI culture.
        ''' </summary>
        Public Shared ReadOnly Property DisplayConfiguration_PageTitle2 As String = "Infos"
        Public Shared ReadOnly Property Createdate As String = "Erstellt am"
        Public Shared ReadOnly Property ChangeDate As String = "Geändert am"
        Public Shared ReadOnly Property CreateUser As String = "Erstellt von"
        Public Shared ReadOnly Property ChangeUser As String = "Geändert von"
        ''' <summary>
        ''' Lower-case and odd names stay as they are, because the footer XAML refers to them by
        ''' exactly these names.
        ''' </summary>
        Public Shared ReadOnly Property lrefer As String = "Ihre Referenz"
        Public Shared ReadOnly Property Paymentterms As String = "Zahlungsbedingung"
        Public Shared ReadOnly Property paymwithindays As String = "Zahlbar innert Tagen"
        Public Shared ReadOnly Property lemployee1 As String = "Unsere Referenz"
        Public Shared ReadOnly Property VATnumber As String = "MwSt.-Nummer"
        Public Shared ReadOnly Property Perpay As String = "Rechnungsempfänger"
        Public Shared ReadOnly Property TabItemFooterText1 As String = "Fusstext 1"
        Public Shared ReadOnly Property TabItemFooterText2 As String = "Fusstext 2"
        Public Shared ReadOnly Property History_TabItem_Caption_2 As String = "Versionen"

    End Class

End Namespace
