' Represents one row of tblUMLCProof, a log of user sign-on and sign-off events with device,
' login, network, license and database details. Each property reads or writes its column through
' GetRowValue and SetRowValue from the DataRowObject base, passing NameOf of the property as the
' field name. Because of this, property names double as column names and must stay equal to the
' FieldName in each EntityMemberMetadata. The attributes on the class and its properties carry
' captions, prompts, display order and length limits for whatever reads that metadata. A new
' instance is stamped with the current time and user name, and the validation and reference-data
' hooks accept every row.
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' The class attributes map the type to table tblUMLCProof and data table UMLCProof, and declare
''' ConflictOption.OverwriteChanges with FilteringOnServer set to False.
''' </summary>
<DisplayName("Registrierung der Benutzer")>
<Description("Tabelle: tblUMLCProof. Table for protocoll of sign on and sign off users for license checking")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUMLCProof",
                   DataTableName:="UMLCProof",
                   ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
                   FilteringOnServer:=False)>
Public Class UMLCProof
    Inherits DataRowObject(Of UserMngmtManager)

    ''' <summary>
    ''' Key Field of Table
    ''' </summary>
    ''' <value>The key.</value>
    <DisplayName("Key")> ' <text caption="Key" />
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1,
             AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Key As Guid
        Get
            ' Key is the only property marked IsPrimaryKey. NameOf(Key) yields "Key", which
            ' matches its FieldName, and every property below follows the same pattern.
            Return GetRowValue(Of Guid)(NameOf(Key))
        End Get
        Set(value As Guid)
            ' The value goes straight to the row, and nothing in this class checks that the key is
            ' unique.
            SetRowValue(Of Guid)(NameOf(Key), value)
        End Set
    End Property

    ''' <summary>
    ''' Name des Rechners
    ''' </summary>
    ''' <value>The name of the device.</value>
    <DisplayName("Systemname")> ' <text caption="Systemname" />
    <Description("Feld: DeviceName. Name of the device <caption=Systemname> <fielduse=mand> <prompt=Name des Arbeitsplatzes> <sort=2>")>
    <Display(Name:="Systemname", ShortName:="Systemname",
             Prompt:="Name des Arbeitsplatzes", Order:=2,
             AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Name of the device")>
    <EntityMemberMetadata(FieldName:="DeviceName", Usage:=Usage.Mandatory, MaxLength:=50)>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    Public Property DeviceName As String
        Get
            ' DeviceName, DeviceID and WindowsLogin are the three fields declared Mandatory and
            ' Required, each capped at 50 characters by metadata. The getter enforces neither rule
            ' and returns whatever the row holds.
            Return GetRowValue(Of String)(NameOf(DeviceName))
        End Get
        Set(value As String)
            ' SetRowValue receives the value unchanged, so a longer or empty name is neither
            ' trimmed nor rejected at this point.
            SetRowValue(Of String)(NameOf(DeviceName), value)
        End Set
    End Property

    ''' <summary>
    ''' ID des Rechners
    ''' </summary>
    ''' <value>The identifier of the device.</value>
    <DisplayName("System-ID")> ' <text caption="System-ID" />
    <Description("Feld: DeviceID. ID of the device <caption=System-ID> <fielduse=mand> <prompt=ID des Arbeitsplatzes> <sort=3>")>
    <Display(Name:="System-ID", ShortName:="System-ID", Description:="ID of the device",
             Prompt:="ID des Arbeitsplatzes", Order:=3,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DeviceID", Usage:=Usage.Mandatory, MaxLength:=50)>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    Public Property DeviceID As String
        Get
            ' Kept as text rather than a number, so its format is not checked here.
            Return GetRowValue(Of String)(NameOf(DeviceID))
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(DeviceID), value)
        End Set
    End Property

    ''' <summary>
    ''' Name des Windows Login
    ''' </summary>
    ''' <value>The name of the windows login.</value>
    <DisplayName("Windows Login")> ' <text caption="Windows Login" />
    <Description("Feld: WindowsLogin. Name of the deviceWindows Login <caption=Windows Login> <fielduse=mand> <prompt=Name des Windows Login> <sort=4>")>
    <Display(Name:="Windows Login", ShortName:="Windows Login", Description:="Name of the deviceWindows Login",
             Prompt:="Name des Windows Login", Order:=4,
             AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="WindowsLogin", Usage:=Usage.Mandatory, MaxLength:=50)>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    Public Property WindowsLogin As String
        Get
            ' The third mandatory text field, also limited to 50 characters by its metadata.
            Return GetRowValue(Of String)(NameOf(WindowsLogin))
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(WindowsLogin), value)
        End Set
    End Property

    ''' <summary>
    ''' Name des Applikationslogin
    ''' </summary>
    ''' <value>The name of the application login.</value>
    <DisplayName("Applikationslogin")> '<text caption="Applikationslogin" />
    <Description("Feld: APPLogin. Name of the Application Login if available <caption=Applikationslogin> <fielduse=edit> <prompt=Name des Appliaktionslogin> <sort=5>")>
    <Display(Name:="Applikationslogin", ShortName:="Applikationslogin", Prompt:="Name des Appliaktionslogin", Description:="Name of the Application Login if available",
             Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="APPLogin", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property APPLogin As String
        Get
            ' Unlike the three fields above, APPLogin uses Usage.Edit and has no Required
            ' attribute, so rows may leave it empty.
            Return GetRowValue(Of String)(NameOf(APPLogin))
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(APPLogin), value)
        End Set
    End Property

    ''' <summary>
    ''' IP Adresse des Rechners
    ''' </summary>
    ''' <value>The ip4 adress.</value>
    <DisplayName("IP4-Adressen")> ' <text caption="IP4-Adressen" />
    <Description("Feld: IP4Adress. IP 4 adress of pc <caption=IP4-Adressen> <fielduse=edit> <prompt=IP4 Adresse> <sort=6>")>
    <Display(Name:="IP4-Adressen", ShortName:="IP4-Adressen", Description:="IP 4 adress of pc", Prompt:="IP4 Adresse", Order:=6,
            AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IP4Adress", Usage:=Usage.Edit, MaxLength:=15)>
    <Editable(True)>
    <Browsable(True)>
    Public Property IP4Adress As String
        Get
            Return GetRowValue(Of String)(NameOf(IP4Adress))
        End Get
        Set(value As String)
            ' The address is stored as text, and nothing here parses it or checks that it is IPv4.
            SetRowValue(Of String)(NameOf(IP4Adress), value)
        End Set
    End Property

    ''' <summary>
    ''' IP Adresse des Rechners
    ''' </summary>
    ''' <value>The ip6 adress.</value>
    <DisplayName("IP6-Adressen")> ' <text caption="IP6-Adressen" />
    <Description("Feld: IP6Adress. IP 6 adress of pc <caption=IP6-Adressen> <fielduse=edit> <prompt=IP6 Adresse> <sort=7>")>
    <Display(Name:="IP6-Adressen", ShortName:="IP6-Adressen", Description:="IP 6 adress of pc", Prompt:="IP6 Adresse", Order:=7,
            AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IP6Adress", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property IP6Adress As String
        Get
            ' The 50-character limit leaves room beyond the 39 characters of a full IPv6 address
            ' written as eight groups of four hex digits plus seven colons (32 + 7 = 39).
            Return GetRowValue(Of String)(NameOf(IP6Adress))
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(IP6Adress), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the sign on off.
    ''' </summary>
    ''' <value>true für Anmeldung, false für Abmeldung</value>
    <DisplayName("Sign On/off")> '<text caption="Sign On/off" />
    <Description("Feld: SignOnOff. true sign on; false sign off <caption=Sign On/off> <fielduse=edit> <prompt=True für Einlogen - False für Ausloggen> <sort=8>")>
    <Display(Name:="Sign On/off", ShortName:="Sign On/off", Prompt:="True für Einlogen - False für Ausloggen", Description:="true sign on; false sign off",
             Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SignOnOff", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property SignOnOff As Boolean
        Get
            ' This is the only getter that passes a second argument, False, to GetRowValue. Per
            ' the attribute text, True marks a sign-on and False a sign-off.
            Return GetRowValue(Of Boolean)(NameOf(SignOnOff), False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)(NameOf(SignOnOff), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the SignOnOffTime.
    ''' </summary>
    ''' <value>Anmelde- Abmeldezeit</value>
    <DisplayName("An/Abmeldezeit")> '<text caption="An/Abmeldezeit" />
    <Description("Feld: SignOnOffTime. sign on/off time IP 4 adress of pc <caption=An/Abmeldezeit> <fielduse=edit> <prompt=An- Abmeldezeit> <sort=9>")>
    <Display(Name:="An/Abmeldezeit", ShortName:="An/Abmeldezeit", Prompt:="An- Abmeldezeit", Description:="sign on/off time IP 4 adress of pc",
             Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SignOnOffTime", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property SignOnOffTime As Date?
        Get
            ' Nullable, so an entry can exist without a time, and it is set independently of
            ' DateEdited, which the constructor fills.
            Return GetRowValue(Of Date?)(NameOf(SignOnOffTime))
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)(NameOf(SignOnOffTime), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the license app code.
    ''' </summary>
    ''' <value>Lizensch gültige Applikation</value>
    <DisplayName("Lizenzmodulnummer")> ' <text caption="Lizenzmodulnummer" />
    <Description("Feld: LicenseAppCode. Number of License App <caption=Lizenzmodulnummer> <fielduse=edit> <prompt=Numemr des Lizenzapp> <sort=10>")>
    <Display(Name:="Lizenzmodulnummer", ShortName:="Lizenzmodulnummer", Prompt:="Numemr des Lizenzapp", Description:="Number of License App",
             Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="LicenseAppCode", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property LicenseAppCode As Integer?
        Get
            ' A nullable Integer with no MaxLength, and the value is not range-checked in this
            ' class.
            Return GetRowValue(Of Integer?)(NameOf(LicenseAppCode))
        End Get
        Set(value As Integer?)
            ' Accepts Nothing, which clears the license code.
            SetRowValue(Of Integer?)(NameOf(LicenseAppCode), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the DBProfile.
    ''' </summary>
    ''' <value>DBProfil</value>
    <DisplayName("Datenbankprofilname")> ' <text caption="Datenbankprofilname" />
    <Description("Feld: DBProfile. Name of DB Profile <caption=Datenbankprofilname> <fielduse=edit> <prompt=Name des Datenbankprofils> <sort=11>")>
    <Display(Name:="Datenbankprofilname", ShortName:="Datenbankprofilname", Prompt:="Name des Datenbankprofils", Description:="Name of DB Profile",
             Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DBProfile", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DBProfile As String
        Get
            ' DBProfile, DBName and DBServerName are free text of up to 50 characters each, stored
            ' as given.
            Return GetRowValue(Of String)(NameOf(DBProfile))
        End Get
        Set(value As String)
            ' Each of these three setters writes its text unchanged, and nothing here checks that
            ' profile, database and server names agree.
            SetRowValue(Of String)(NameOf(DBProfile), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the DBName.
    ''' </summary>
    ''' <value>Name der Datenbank</value>
    <DisplayName("Datenbankname")> ' <text caption="Datenbankname" />
    <Description("Feld: DBName. Name of Database <caption=Datenbankname> <fielduse=edit> <prompt=Name der Datenbank> <sort=12>")>
    <Display(Name:="Datenbankname", ShortName:="Datenbankname", Prompt:="Name der Datenbank", Description:="Name of Database",
             Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DBName", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DBName As String
        Get
            Return GetRowValue(Of String)(NameOf(DBName))
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(DBName), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the DBServerName.
    ''' </summary>
    ''' <value>Name des Datenbank Servers</value>
    <DisplayName("Datenbanknameservername")> ' <text caption="Datenbanknameservername" />
    <Description("Feld: DBServerName. Name of Database server <caption=Datenbanknameservername> <fielduse=edit> <prompt=Name des Datenbankservers> <sort=13>")>
    <Display(Name:="Datenbanknameservername", ShortName:="Datenbanknameservername", Prompt:="Name des Datenbankservers", Description:="Name of Database server",
             Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DBServerName", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DBServerName As String
        Get
            Return GetRowValue(Of String)(NameOf(DBServerName))
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(DBServerName), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the EntryType.
    ''' </summary>
    ''' <value>Eintragstyp 1=Normal, 2=Info, 3=Warnung, 4=Mißbrauch</value>
    <DisplayName("Eintragungstyp")> ' <text caption="Eintragungstyp" />
    <Description("Feld: EntryType. type of entry <caption=Eintragungstyp> <fielduse=edit> <prompt=Type des Eintrage 1=Normal; 2=Info; 3=Warnung; 4=Misbrauch> <sort=14>")>
    <Display(Name:="Eintragungstyp", ShortName:="Eintragungstyp", Prompt:="Type des Eintrage 1=Normal; 2=Info; 3=Warnung; 4=Misbrauch", Description:="type of entry",
             Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EntryType", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property EntryType As Integer?
        Get
            ' The prompt lists 1 = normal, 2 = info, 3 = warning and 4 = misuse, but the property
            ' accepts any Integer or Nothing. A value such as 7 is stored as is, because
            ' Validating checks nothing.
            Return GetRowValue(Of Integer?)(NameOf(EntryType))
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)(NameOf(EntryType), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the CheckingText.
    ''' </summary>
    ''' <value>Text des Pruefergebnisse</value>
    <DisplayName("Protokolltext")> ' <text caption="Protokolltext" />
    <Description("Feld: CheckingText. text for entry speccially for 2-4 <caption=Protokolltext> <fielduse=edit> <prompt=Text zu Protokolleintrag mit Prüfungsergebnis> <sort=15>")>
    <Display(Name:="Protokolltext", ShortName:="Protokolltext", Prompt:="Text zu Protokolleintrag mit Prüfungsergebnis", Description:="text for entry speccially for 2-4",
             Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="CheckingText", Usage:=Usage.Edit, MaxLength:=5000)>
    <Editable(True)>
    <Browsable(True)>
    Public Property CheckingText As String
        Get
            ' Has the largest limit in the class, 5000 characters, and its description ties it
            ' mainly to entry types 2 to 4.
            Return GetRowValue(Of String)(NameOf(CheckingText))
        End Get
        Set(value As String)
            ' Text over 5000 characters is passed on unchanged; only the metadata records the
            ' limit.
            SetRowValue(Of String)(NameOf(CheckingText), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the DateEdited.
    ''' </summary>
    ''' <value>The date edited.</value>
    <DisplayName("DateEdited")> ' <text caption="DateEdited" />
    <Description("Feld: DateEdited. <sort=16>")>
    <Display(Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.None)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DateEdited As Date?
        Get
            ' DateEdited and UserEdited use Usage.None and are filled by the constructor. Nothing
            ' in this class updates them again when other properties change.
            Return GetRowValue(Of Date?)(NameOf(DateEdited))
        End Get
        Set(value As Date?)
            ' A caller may still overwrite the constructor's stamp through this setter.
            SetRowValue(Of Date?)(NameOf(DateEdited), value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the UserEdited.
    ''' </summary>
    ''' <value>The user edited.</value>
    <DisplayName("UserEdited")> ' <text caption="UserEdited" />
    <Description("Feld: UserEdited. <sort=17>")>
    <Display(Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.None, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property UserEdited As String
        Get
            ' Receives Environment.UserName from the constructor, and its metadata limits it to 25
            ' characters.
            Return GetRowValue(Of String)(NameOf(UserEdited))
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(UserEdited), value)
        End Set
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <ComponentModel.Browsable(False)>
    <ComponentModel.ReadOnly(True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            ' Kept for older callers; it returns the same object as Manager, so both names reach
            ' one manager instance.
            Return Me.Manager
        End Get
    End Property
    <Browsable(True)>
    <ComponentModel.ReadOnly(True)>
    Public ReadOnly Property Myself As UMLCProof
        Get
            ' Returns this same instance rather than a copy, so changes made through Myself are
            ' changes to this row.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Every instance made through this constructor starts with DateEdited set to the current local
    ''' time and UserEdited set to Environment.UserName. Both are written through SetRowValue like
    ''' any other field.
    ''' </summary>
    Public Sub New()

        ' Date.Now is local time, not UTC.
        DateEdited = Date.Now
        UserEdited = Environment.UserName

    End Sub

    Public Overrides Function ToString() As String

        ' Uses DeviceName as the text form of the entry, so anything that calls ToString gets the
        ' machine name.
        Return DeviceName

    End Function

    Protected Overrides Function Validating() As Boolean

        ' Returns True for every row without looking at any field, so the Required rules, the
        ' MaxLength limits and the EntryType values are not checked by this override.
        Return True

    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean

        ' No related data is removed alongside an entry; the hook reports success immediately.
        Return True

    End Function

    Protected Overrides Function SaveReferenceData() As Boolean

        ' Reports success without doing any work.
        Return True

    End Function

End Class
