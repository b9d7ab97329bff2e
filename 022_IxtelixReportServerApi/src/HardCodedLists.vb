''' <summary>
''' The fixed choices of the report server's screens: parameter and program types, export
''' formats and code pages, and the operators and connectors of table combo box conditions.
''' </summary>
Public Module HardCodedLists

    Public Class ParTypeItem
        Public Property ParType As ParType
        Public Property ParTypeTxt As String
    End Class

    Public Class AppTypeItem
        Public Property AppType As AppType
        Public Property AppTypeTxt As String
    End Class

    Public Function GetParTypeText(parType As ParType) As String
        Return [Enum].GetName(GetType(ParType), parType)
    End Function

    Public ReadOnly Property ParTypes As List(Of ParTypeItem)
        Get
            Return [Enum].GetValues(GetType(ParType)).Cast(Of ParType).Select(Function(itm) New ParTypeItem With {.ParType = itm, .ParTypeTxt = GetParTypeText(itm)}).ToList()
        End Get
    End Property

    Public ReadOnly Property AppTypes As List(Of AppTypeItem)
        Get
            Return [Enum].GetValues(GetType(AppType)).Cast(Of AppType).Select(Function(itm) New AppTypeItem With {.AppType = itm, .AppTypeTxt = itm.ToString()}).ToList()
        End Get
    End Property

    ''' <summary>The export formats of a user-defined export; the keys are those of the UI's ExportTo.</summary>
    Public ReadOnly Property CrExportFormats As Dictionary(Of Integer, String)
        Get
            Return New Dictionary(Of Integer, String) From {{1, "PDF"}, {2, "Excel (Daten)"}, {3, "Excel"}, {4, "Word"}, {5, "CSV"}, {6, "Text"}}
        End Get
    End Property

    Public ReadOnly Property CrCodePages As Dictionary(Of Integer, String)
        Get
            Return New Dictionary(Of Integer, String) From {{1252, "Windows-1252"}, {850, "DOS 850"}, {28591, "ISO-8859-1"}, {65001, "UTF-8"}}
        End Get
    End Property

    Public ReadOnly Property ConditionsList As List(Of String)
        Get
            Return New List(Of String) From {"=", "<>", "<", "<=", ">", ">=", "LIKE"}
        End Get
    End Property

    Public ReadOnly Property ConnectorList As List(Of String)
        Get
            Return New List(Of String) From {"", "AND", "OR"}
        End Get
    End Property

End Module
