''' <summary>
''' Metadata that is stored in FMD/XML for diagnostics.
''' </summary>
Public NotInheritable Class DumpHeaderRequest
    ''' <summary>
    ''' Gets or sets the option code.
    ''' </summary>
    Public Property OptionCode As Integer

    ''' <summary>
    ''' Gets or sets the company number.
    ''' </summary>
    Public Property CompanyNumber As Integer?

    ''' <summary>
    ''' Gets or sets the business year number.
    ''' </summary>
    Public Property BusinessYearNumber As Integer?

    ''' <summary>
    ''' Gets or sets the company name.
    ''' </summary>
    Public Property CompanyName As String

    ''' <summary>
    ''' Gets or sets the option code caption.
    ''' </summary>
    Public Property OptionCodeInfo As String

    ''' <summary>
    ''' Gets or sets the database schema version.
    ''' </summary>
    Public Property DatabaseSchemaVersion As String

    ''' <summary>
    ''' Gets or sets the originating application version.
    ''' </summary>
    Public Property ApplicationVersion As String

    ''' <summary>
    ''' Gets or sets the product ID.
    ''' </summary>
    Public Property ProductId As Integer

    ''' <summary>
    ''' Gets or sets the product name.
    ''' </summary>
    Public Property ProductName As String

    ''' <summary>
    ''' Gets or sets the export timestamp.
    ''' </summary>
    Public Property ExportDate As Date
End Class
