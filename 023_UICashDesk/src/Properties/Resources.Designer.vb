''' <summary>
''' The labels the settings XAML of this part reads through x:Static (namespace UI.CashDesk.Properties).
''' </summary>
Namespace Properties

    Public Class Resources

        Private Shared ReadOnly resourceMan As New Global.System.Resources.ResourceManager("UI.CashDesk.Properties.Resources", GetType(Resources).Assembly)

        Public Shared ReadOnly Property CD_SECTION_HEADER() As String
            Get
                Return resourceMan.GetString("CD_SECTION_HEADER")
            End Get
        End Property

        Public Shared ReadOnly Property LABEL_CASH_DEVICE() As String
            Get
                Return resourceMan.GetString("LABEL_CASH_DEVICE")
            End Get
        End Property

        Public Shared ReadOnly Property LABEL_WEIGHING_DEVICE() As String
            Get
                Return resourceMan.GetString("LABEL_WEIGHING_DEVICE")
            End Get
        End Property

        Public Shared ReadOnly Property LABEL_PRINTER_NAME() As String
            Get
                Return resourceMan.GetString("LABEL_PRINTER_NAME")
            End Get
        End Property

        Public Shared ReadOnly Property LABEL_IS_RECIPE_PRINTER() As String
            Get
                Return resourceMan.GetString("LABEL_IS_RECIPE_PRINTER")
            End Get
        End Property

        Public Shared ReadOnly Property LABEL_CR_RECEIPT_NAME() As String
            Get
                Return resourceMan.GetString("LABEL_CR_RECEIPT_NAME")
            End Get
        End Property

        Public Shared ReadOnly Property LABEL_CR_JOURNAL_NAME() As String
            Get
                Return resourceMan.GetString("LABEL_CR_JOURNAL_NAME")
            End Get
        End Property

    End Class

End Namespace
