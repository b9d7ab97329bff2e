''' <summary>
''' The labels the XAML of this part reads through x:Static (namespace UI.BaseData.Properties).
''' </summary>
Namespace Properties

    Public Class Resources

        Private Shared s_resourceManager As Global.System.Resources.ResourceManager

        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If s_resourceManager Is Nothing Then
                    s_resourceManager = New Global.System.Resources.ResourceManager("UI.BaseData.Properties.Resources", GetType(Resources).Assembly)
                End If
                Return s_resourceManager
            End Get
        End Property

        Public Shared Property Culture() As Global.System.Globalization.CultureInfo

        Public Shared ReadOnly Property AddCompany() As String
            Get
                Return ResourceManager.GetString("AddCompany", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property AddFinYear() As String
            Get
                Return ResourceManager.GetString("AddFinYear", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property CardDevice() As String
            Get
                Return ResourceManager.GetString("CardDevice", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property CashDevice() As String
            Get
                Return ResourceManager.GetString("CashDevice", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property CashDeviceId() As String
            Get
                Return ResourceManager.GetString("CashDeviceId", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property City() As String
            Get
                Return ResourceManager.GetString("City", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Country() As String
            Get
                Return ResourceManager.GetString("Country", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property County() As String
            Get
                Return ResourceManager.GetString("County", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Details() As String
            Get
                Return ResourceManager.GetString("Details", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceDescription() As String
            Get
                Return ResourceManager.GetString("DeviceDescription", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property FinancialYear() As String
            Get
                Return ResourceManager.GetString("FinancialYear", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property HintShowCashDesk() As String
            Get
                Return ResourceManager.GetString("HintShowCashDesk", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Housenumber() As String
            Get
                Return ResourceManager.GetString("Housenumber", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property LastUsed() As String
            Get
                Return ResourceManager.GetString("LastUsed", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property SalutationCode() As String
            Get
                Return ResourceManager.GetString("SalutationCode", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property SqlPassword() As String
            Get
                Return ResourceManager.GetString("SqlPassword", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Street() As String
            Get
                Return ResourceManager.GetString("Street", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property TWINTDevice() As String
            Get
                Return ResourceManager.GetString("TWINTDevice", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property TestSQLConnection() As String
            Get
                Return ResourceManager.GetString("TestSQLConnection", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property UsedOn() As String
            Get
                Return ResourceManager.GetString("UsedOn", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property WeighingDevice() As String
            Get
                Return ResourceManager.GetString("WeighingDevice", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property WeighingDeviceDescription() As String
            Get
                Return ResourceManager.GetString("WeighingDeviceDescription", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property WeighingDeviceId() As String
            Get
                Return ResourceManager.GetString("WeighingDeviceId", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Zipcode() As String
            Get
                Return ResourceManager.GetString("Zipcode", Culture)
            End Get
        End Property

    End Class

End Namespace
