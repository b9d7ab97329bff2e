Imports Ixtelix.Core

''' <summary>
''' Gibt an, von welchem Prozess die Protokoll-Informationen stammen. Das ist wichtig, um entsprechend gefiltert 
''' und gruppiert, bzw. zusammengefasst darstellen zu können.
''' </summary>
Public Enum ProtcolTypeCode

    ''' <summary>
    ''' None has no SRDescription, so it has no display text. Every other member names its text
    ''' resource through NameOf, so a renamed resource key fails the build.
    ''' </summary>
    None

    <SRDescription(GetType(TechnicalDataStrings), NameOf(TechnicalDataStrings.ProtTypeMobileLog))>
    MobileLog

    <SRDescription(GetType(TechnicalDataStrings), NameOf(TechnicalDataStrings.ProtTypeMobileTransfer))>
    MobileTransfer

    <SRDescription(GetType(TechnicalDataStrings), NameOf(TechnicalDataStrings.ProtTypeBalanceImport))>
    BalanceImport

    <SRDescription(GetType(TechnicalDataStrings), NameOf(TechnicalDataStrings.ProtTypeInvoiceRun))>
    InvoiceRun

    <SRDescription(GetType(TechnicalDataStrings), NameOf(TechnicalDataStrings.ProtTypeInvoiceRunSummary))>
    InvoiceRunSummary

    <SRDescription(GetType(TechnicalDataStrings), NameOf(TechnicalDataStrings.ProtTypeInvoiceEMailing))>
    InvoiceEMailing

    ''' <summary>The protocol of a mobile device's data file taken over into the database (062 MobileDbImport).</summary>
    <SRDescription(GetType(TechnicalDataStrings), NameOf(TechnicalDataStrings.ProtTypeMobileImport))>
    MobileImport
End Enum
