'''<summary>
'''  Strongly typed access to PricingStrings.resx: the names of the price list types.
'''</summary>
Friend Class PricingStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If resourceMan Is Nothing Then
                resourceMan = New Global.System.Resources.ResourceManager("Api.Pricing.PricingStrings", GetType(PricingStrings).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

    Friend Shared ReadOnly Property PLTypeNameArticle() As String
        Get
            Return ResourceManager.GetString("PLTypeNameArticle", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property PLTypeNameObjectItem() As String
        Get
            Return ResourceManager.GetString("PLTypeNameObjectItem", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property PLTypeNameObjectType() As String
        Get
            Return ResourceManager.GetString("PLTypeNameObjectType", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property PLTypeNameWasteType() As String
        Get
            Return ResourceManager.GetString("PLTypeNameWasteType", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property PLTypeNameDocking() As String
        Get
            Return ResourceManager.GetString("PLTypeNameDocking", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property PLTypeNameNone() As String
        Get
            Return ResourceManager.GetString("PLTypeNameNone", Culture)
        End Get
    End Property

End Class
