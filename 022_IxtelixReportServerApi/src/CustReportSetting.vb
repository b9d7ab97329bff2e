Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' A user's export settings of a report (tblASCustReportSettings), saved from the report
''' parameter dialog.
''' </summary>
<DisplayName("Exporteinstellungen")>
<EntityClassMetadata(TableName:="tblASCustReportSettings", DataTableName:="CustReportSettings")>
Public Class CustReportSetting
    Inherits ReportServerRow
    Implements IExportSettings

    ''' <summary>
    ''' Links the setting to a report's Key in tblASReports; FindSettings matches on it.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ReportKey", Usage:=Usage.Hidden, IsForeignKey:=True, PkTableName:="tblASReports", PkFieldName:="Key")>
    Public Property ReportKey As Guid
        Get
            Return GetRowValue(Of Guid)("ReportKey")
        End Get
        Set(value As Guid)
            SetRowValue("ReportKey", value)
        End Set
    End Property

    ''' <summary>
    ''' FindSettings compares this with Manager.CurrentUser ignoring case, so "ADMIN" and "admin"
    ''' are the same user.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="UserName", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property UserName As String
        Get
            Return GetRowValue(Of String)("UserName")
        End Get
        Set(value As String)
            SetRowValue("UserName", value)
        End Set
    End Property

    ''' <summary>
    ''' Kept as a plain Integer in the row; nothing in this class converts or checks the value.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ExportFormat", Usage:=Usage.Edit)>
    Public Property ExportFormat As Integer
        Get
            Return GetRowValue(Of Integer)("ExportFormat")
        End Get
        Set(value As Integer)
            SetRowValue("ExportFormat", value)
        End Set
    End Property

    ''' <summary>
    ''' Kept as a plain Integer; this class does not check that the number is a valid code page.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="CodePage", Usage:=Usage.Edit)>
    Public Property CodePage As Integer
        Get
            Return GetRowValue(Of Integer)("CodePage")
        End Get
        Set(value As Integer)
            SetRowValue("CodePage", value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Boolean column; reads go through GetRowValue like every other property here.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="Unquote", Usage:=Usage.Edit)>
    Public Property Unquote As Boolean
        Get
            Return GetRowValue(Of Boolean)("Unquote")
        End Get
        Set(value As Boolean)
            SetRowValue("Unquote", value)
        End Set
    End Property

    ''' <summary>
    ''' This and the following export properties also implement IExportSettings, so export code can
    ''' read them without knowing the row type.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ExportPath", Usage:=Usage.Edit, MaxLength:=255)>
    Public Property ExportPath As String Implements IExportSettings.ExportPath
        Get
            Return GetRowValue(Of String)("ExportPath")
        End Get
        Set(value As String)
            SetRowValue("ExportPath", value)
        End Set
    End Property

    ''' <summary>
    ''' Up to 255 characters, the same limit as ExportPath and ExportOpenWith.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ExportFileName", Usage:=Usage.Edit, MaxLength:=255)>
    Public Property ExportFileName As String Implements IExportSettings.ExportFileName
        Get
            Return GetRowValue(Of String)("ExportFileName")
        End Get
        Set(value As String)
            SetRowValue("ExportFileName", value)
        End Set
    End Property

    ''' <summary>
    ''' Goes together with ExportPrefixDateFormat, which holds the format string for the date
    ''' prefix.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ExportAddDatePrefix", Usage:=Usage.Edit)>
    Public Property ExportAddDatePrefix As Boolean Implements IExportSettings.ExportAddDatePrefix
        Get
            Return GetRowValue(Of Boolean)("ExportAddDatePrefix")
        End Get
        Set(value As Boolean)
            SetRowValue("ExportAddDatePrefix", value)
        End Set
    End Property

    ''' <summary>
    ''' The format text is only stored here; this class does not check it.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ExportPrefixDateFormat", Usage:=Usage.Edit, MaxLength:=50)>
    Public Property ExportPrefixDateFormat As String Implements IExportSettings.ExportPrefixDateFormat
        Get
            Return GetRowValue(Of String)("ExportPrefixDateFormat")
        End Get
        Set(value As String)
            SetRowValue("ExportPrefixDateFormat", value)
        End Set
    End Property

    ''' <summary>
    ''' Goes together with ExportOpenWith, which names what opens the exported file.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ExportAutoOpen", Usage:=Usage.Edit)>
    Public Property ExportAutoOpen As Boolean Implements IExportSettings.ExportAutoOpen
        Get
            Return GetRowValue(Of Boolean)("ExportAutoOpen")
        End Get
        Set(value As Boolean)
            SetRowValue("ExportAutoOpen", value)
        End Set
    End Property

    ''' <summary>
    ''' Up to 255 characters; stored unchecked like the other text settings.
    ''' </summary>
    <EntityMemberMetadata(FieldName:="ExportOpenWith", Usage:=Usage.Edit, MaxLength:=255)>
    Public Property ExportOpenWith As String Implements IExportSettings.ExportOpenWith
        Get
            Return GetRowValue(Of String)("ExportOpenWith")
        End Get
        Set(value As String)
            SetRowValue("ExportOpenWith", value)
        End Set
    End Property

End Class

''' <summary>
''' Same table and DataTable names as the row class, so both map to tblASCustReportSettings.
''' </summary>
<EntityClassMetadata(TableName:="tblASCustReportSettings", DataTableName:="CustReportSettings")>
Public Class CustReportSettings
    Inherits ReportServerTable(Of CustReportSetting)

    ''' <summary>
    ''' Loads by default; noLoadData True goes to ReportServerTable unchanged.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, Optional noLoadData As Boolean = False)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' getList and sourceList go to ReportServerTable unchanged.
    ''' </summary>
    Friend Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of CustReportSetting)), sourceList As CustReportSettings)
        MyBase.New(manager, getList, sourceList)
    End Sub

    ''' <summary>The current user's settings of a report.</summary>
    Public Function FindSettings(reportKey As Guid) As CustReportSetting
        ' The first row in list order whose ReportKey matches and whose UserName equals the
        ' current user ignoring case; Nothing when there is none. If a user has two rows for a
        ' report, only the first is found.
        Return Me.FirstOrDefault(Function(itm) itm.ReportKey = reportKey AndAlso String.Equals(itm.UserName, Manager.CurrentUser, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
