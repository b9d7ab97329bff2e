Namespace Localization

    ''' <summary>
    ''' Texts of the manual address fields (UI.Invoice's InvoiceAddressManualControl reads them
    ''' through x:Static).
    ''' </summary>
    Public NotInheritable Class Translation

        ''' <summary>
        ''' The private constructor prevents instances; together with NotInheritable the class only
        ''' serves its shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Fixed German literals, not read from resources, so they stay the same whatever the UI
        ''' culture is.
        ''' </summary>
        Public Shared ReadOnly Property Label_DeliveryAddress As String = "Lieferadresse"
        Public Shared ReadOnly Property ToolTip_DeleteAddressManual As String = "Adressfelder leeren"
        Public Shared ReadOnly Property ToolTip_Name1 As String = "Name 1"
        Public Shared ReadOnly Property ToolTip_Name2 As String = "Name 2"
        Public Shared ReadOnly Property ToolTip_Name3 As String = "Name 3"
        Public Shared ReadOnly Property ToolTip_Street As String = "Strasse"
        Public Shared ReadOnly Property ToolTip_POBox As String = "Postfach"
        Public Shared ReadOnly Property ToolTip_Zip As String = "PLZ"
        Public Shared ReadOnly Property ToolTip_Place As String = "Ort"
        ''' <summary>
        ''' Each value is assigned once by its initializer and is read-only to callers.
        ''' </summary>
        Public Shared ReadOnly Property ToolTip_Country As String = "Land"

    End Class

End Namespace
