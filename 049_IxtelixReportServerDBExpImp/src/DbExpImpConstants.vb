''' <summary>
''' Dumpname, Tabellenname und Spaltennamen sowie das Zusatzinhaltsverzeichnis
''' für den ReportServer-Dump.
''' </summary>
Public NotInheritable Class DbExpImpConstants

    ''' <summary>
    ''' Unlike the Const members, this value is read through the property at run time, so code
    ''' compiled against an earlier build still sees a changed value without being recompiled.
    ''' </summary>
    Public Shared ReadOnly Property ProductId As Integer
        Get
            Return 99
        End Get
    End Property

    Public Const ProductName As String = "ReportServer"
    ''' <summary>
    ''' The legacy product id and name form a separate pair next to the current ProductId and
    ''' ProductName.
    ''' </summary>
    Public Const LegacyProductId As Integer = 5
    Public Const LegacyProductName As String = "Report Server"

    ''' <summary>
    ''' The current dump extension sits beside the legacy zip extension.
    ''' </summary>
    Public Const DumpFileExtension As String = ".dbdmp"
    Public Const LegacyZipFileExtension As String = ".zip"
    ''' <summary>
    ''' AdditionalContentFactory compares archive paths against this name ignoring case, strips it
    ''' as the first segment, and sets it as the root archive directory of report entries.
    ''' </summary>
    Public Const ReportArchiveDirectoryName As String = "RptDir"

    Public Const ParamDetSelectionTableName As String = "tblASParamDetSelection"
    Public Const ParameterDetailsTableName As String = "tblASParameterDetails"
    Public Const ParametersTableName As String = "tblASParameters"
    Public Const ParameterTypesTableName As String = "tblASParameterTypes"
    Public Const ReportsTableName As String = "tblASReports"
    Public Const ReportSortsTableName As String = "tblASReportSorts"
    Public Const ReportTreesTableName As String = "tblASReportTree"
    Public Const TablesTableName As String = "tblASTables"
    Public Const TextVarsTableName As String = "tblASTextVars"
    Public Const ViewsTableName As String = "tblASViews"
    Public Const CustReportSettingsTableName As String = "tblASCustReportSettings"
    Public Const FavoritesTableName As String = "tblASFavorites"

    ''' <summary>
    ''' Column names shared by the ReportServer tables listed above.
    ''' </summary>
    Public Const KeyColumnName As String = "Key"
    Public Const ParamDetKeyColumnName As String = "ParamDetKey"
    Public Const ParamKeyColumnName As String = "ParamKey"
    Public Const ParentNodeKeyColumnName As String = "ParentNodeKey"
    Public Const ParameterTypeKeyColumnName As String = "ParameterTypeKey"
    Public Const ReportKeyColumnName As String = "ReportKey"
    Public Const ReportTreeKeyColumnName As String = "ReportTreeKey"
    Public Const SystemReportColumnName As String = "SystemReport"
    Public Const NodeSecurityColumnName As String = "NodeSecurity"
    ''' <summary>
    ''' The two NodeSecurity values distinguish standard report nodes from user report nodes.
    ''' </summary>
    Public Const StandardReportNodeSecurity As Integer = 1
    Public Const UserReportNodeSecurity As Integer = 2

    Private Sub New()
    End Sub

End Class
