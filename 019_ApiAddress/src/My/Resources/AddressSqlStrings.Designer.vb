Namespace My.Resources

    '''<summary>
    '''  SQL statements of the address manager (AddressSqlStrings.resx).
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module AddressSqlStrings

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("Api.Address.AddressSqlStrings", GetType(AddressSqlStrings).Assembly)
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  One row per address: key, marketing code, category code.
        '''</summary>
        Friend ReadOnly Property GetAddressAndMarketingCodes() As String
            Get
                Return ResourceManager.GetString("GetAddressAndMarketingCodes")
            End Get
        End Property
    End Module
End Namespace
