Public Enum DBAppType
    Unknown = 0
    MSSql = 1
    Anywhere = 2
    PostgreSQL = 3
    ''' <summary>
    ''' A Microsoft Access database: an import drops its foreign keys and creates them again.
    ''' </summary>
    Access = 4
    ' Names the script generator and the migration use for the database kinds above.
    GuiApp = MSSql
    TestApp = Anywhere
    DBAsa = Anywhere
    Standart = Anywhere
End Enum

<System.Xml.Serialization.XmlType("AtDataType")> _
Public Enum AtDataType
    <System.Xml.Serialization.XmlEnum()> None
    <System.Xml.Serialization.XmlEnum()> VarChar
    ''' <summary>
    ''' XML text is "Integer", not "Int", like "GUID" below; changing these names breaks reading XML
    ''' already written.
    ''' </summary>
    <System.Xml.Serialization.XmlEnum("Integer")> [Int]
    <System.Xml.Serialization.XmlEnum()> [Single]
    <System.Xml.Serialization.XmlEnum()> DateTime
    <System.Xml.Serialization.XmlEnum()> SmallDateTime
    <System.Xml.Serialization.XmlEnum()> Image
    <System.Xml.Serialization.XmlEnum("GUID")> Guid
    <System.Xml.Serialization.XmlEnum("Boolean")> [Boolean]
    <System.Xml.Serialization.XmlEnum()> [Double]
    <System.Xml.Serialization.XmlEnum()> [Decimal]
    ''' <summary>
    ''' Fixed at 99, so adding members above does not change its value.
    ''' </summary>
    DoubleText
    <System.Xml.Serialization.XmlEnum()> [AutoNumber] = 99
    ' Names the dump import uses for the types above.
    [Date] = SmallDateTime
    Float = [Single]

End Enum
