' Maps one row of the tblmAddresses table to an object. Every column is a property backed by a
' private field, and the SQLite attributes name the table, each column and the Guid primary key.
' Each setter compares the incoming value with the stored one through the shared Object.Equals. It
' writes the field only when the two differ, then calls OnPropertyChanged with the property's own
' name, so subscribers hear only about real changes and always after the new value can be read.
' ToString builds a one-line display text from the name, street, zip and place properties.
Imports System.ComponentModel
Imports System.Text

''' <summary>
''' The table name in this attribute and the column names below are what the SQLite mapping uses.
''' Renaming a property leaves its column unchanged as long as the Column attribute is kept, but
''' changing the attribute text points the property at a different column.
''' </summary>
<SQLite.Table("tblmAddresses")>
Public Class Address
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Key is the table's only primary key. The class never creates one, so a new Address holds
    ''' Guid.Empty until a caller assigns a key. Setting Guid.Empty on a fresh instance raises no
    ''' PropertyChanged because the values already match.
    ''' </summary>
    <SQLite.Column("Key"), SQLite.PrimaryKey()>
    Public Property Key As Guid
        Get
            Return _key
        End Get
        Set(value As Guid)
            ' Equals here is the shared Object.Equals(Object, Object), so the Guid is boxed and
            ' compared by value. Every setter below uses the same pattern, so assigning the
            ' current value again changes nothing and sends no notification.
            If Not Equals(_key, value) Then
                _key = value
                ' This string must match the property name exactly. Listeners that filter on
                ' PropertyName would stop reacting if the property were renamed and this string
                ' left stale.
                OnPropertyChanged("Key")
            End If
        End Set
    End Property
    Private _key As Guid

    <SQLite.Column("Name1")>
    Public Property Name1 As String
        Get
            Return _name1
        End Get
        Set(value As String)
            ' String comparison is ordinal and case-sensitive, and Nothing equals Nothing. Nothing
            ' and an empty string differ, though, so switching a field between them raises an
            ' event even though ToString treats both the same.
            If Not Equals(_name1, value) Then
                _name1 = value
                OnPropertyChanged("Name1")
            End If
        End Set
    End Property
    Private _name1 As String

    <SQLite.Column("Name2")>
    Public Property Name2 As String
        Get
            Return _name2
        End Get
        Set(value As String)
            If Not Equals(_name2, value) Then
                _name2 = value
                OnPropertyChanged("Name2")
            End If
        End Set
    End Property
    Private _name2 As String

    <SQLite.Column("Name3")>
    Public Property Name3 As String
        Get
            Return _name3
        End Get
        Set(value As String)
            If Not Equals(_name3, value) Then
                _name3 = value
                OnPropertyChanged("Name3")
            End If
        End Set
    End Property
    Private _name3 As String

    <SQLite.Column("InvContactFullName")>
    Public Property InvContactFullName As String
        Get
            Return _invContactFullName
        End Get
        Set(value As String)
            If Not Equals(_invContactFullName, value) Then
                _invContactFullName = value
                OnPropertyChanged("InvContactFullName")
            End If
        End Set
    End Property
    Private _invContactFullName As String

    <SQLite.Column("Street")>
    Public Property Street As String
        Get
            Return _street
        End Get
        Set(value As String)
            If Not Equals(_street, value) Then
                _street = value
                OnPropertyChanged("Street")
            End If
        End Set
    End Property
    Private _street As String

    <SQLite.Column("POBox")>
    Public Property POBox As String
        Get
            Return _pOBox
        End Get
        Set(value As String)
            If Not Equals(_pOBox, value) Then
                _pOBox = value
                OnPropertyChanged("POBox")
            End If
        End Set
    End Property
    Private _pOBox As String

    <SQLite.Column("CountryKey")>
    Public Property CountryKey As Guid
        Get
            Return _countryKey
        End Get
        Set(value As Guid)
            If Not Equals(_countryKey, value) Then
                _countryKey = value
                OnPropertyChanged("CountryKey")
            End If
        End Set
    End Property
    Private _countryKey As Guid

    <SQLite.Column("CountryFull")>
    Public Property CountryFull As String
        Get
            Return _countryFull
        End Get
        Set(value As String)
            If Not Equals(_countryFull, value) Then
                _countryFull = value
                OnPropertyChanged("CountryFull")
            End If
        End Set
    End Property
    Private _countryFull As String

    <SQLite.Column("Zip")>
    Public Property Zip As String
        Get
            Return _zip
        End Get
        Set(value As String)
            If Not Equals(_zip, value) Then
                _zip = value
                OnPropertyChanged("Zip")
            End If
        End Set
    End Property
    Private _zip As String

    <SQLite.Column("Place")>
    Public Property Place As String
        Get
            Return _place
        End Get
        Set(value As String)
            If Not Equals(_place, value) Then
                _place = value
                OnPropertyChanged("Place")
            End If
        End Set
    End Property
    Private _place As String

    <SQLite.Column("GeoPos")>
    Public Property GeoPos As String
        Get
            Return _geoPos
        End Get
        Set(value As String)
            If Not Equals(_geoPos, value) Then
                _geoPos = value
                OnPropertyChanged("GeoPos")
            End If
        End Set
    End Property
    Private _geoPos As String

    <SQLite.Column("Phone1")>
    Public Property Phone1 As String
        Get
            Return _phone1
        End Get
        Set(value As String)
            If Not Equals(_phone1, value) Then
                _phone1 = value
                OnPropertyChanged("Phone1")
            End If
        End Set
    End Property
    Private _phone1 As String

    <SQLite.Column("Phone2")>
    Public Property Phone2 As String
        Get
            Return _phone2
        End Get
        Set(value As String)
            If Not Equals(_phone2, value) Then
                _phone2 = value
                OnPropertyChanged("Phone2")
            End If
        End Set
    End Property
    Private _phone2 As String

    <SQLite.Column("Phone3")>
    Public Property Phone3 As String
        Get
            Return _phone3
        End Get
        Set(value As String)
            If Not Equals(_phone3, value) Then
                _phone3 = value
                OnPropertyChanged("Phone3")
            End If
        End Set
    End Property
    Private _phone3 As String

    <SQLite.Column("Fax1")>
    Public Property Fax1 As String
        Get
            Return _fax1
        End Get
        Set(value As String)
            If Not Equals(_fax1, value) Then
                _fax1 = value
                OnPropertyChanged("Fax1")
            End If
        End Set
    End Property
    Private _fax1 As String

    <SQLite.Column("Fax2")>
    Public Property Fax2 As String
        Get
            Return _fax2
        End Get
        Set(value As String)
            If Not Equals(_fax2, value) Then
                _fax2 = value
                OnPropertyChanged("Fax2")
            End If
        End Set
    End Property
    Private _fax2 As String

    <SQLite.Column("Mobile1")>
    Public Property Mobile1 As String
        Get
            Return _mobile1
        End Get
        Set(value As String)
            If Not Equals(_mobile1, value) Then
                _mobile1 = value
                OnPropertyChanged("Mobile1")
            End If
        End Set
    End Property
    Private _mobile1 As String

    <SQLite.Column("Mobile2")>
    Public Property Mobile2 As String
        Get
            Return _mobile2
        End Get
        Set(value As String)
            If Not Equals(_mobile2, value) Then
                _mobile2 = value
                OnPropertyChanged("Mobile2")
            End If
        End Set
    End Property
    Private _mobile2 As String

    <SQLite.Column("Email")>
    Public Property Email As String
        Get
            Return _email
        End Get
        Set(value As String)
            If Not Equals(_email, value) Then
                _email = value
                OnPropertyChanged("Email")
            End If
        End Set
    End Property
    Private _email As String

    <SQLite.Column("CustNr")>
    Public Property CustNr As String
        Get
            Return _custNr
        End Get
        Set(value As String)
            If Not Equals(_custNr, value) Then
                _custNr = value
                OnPropertyChanged("CustNr")
            End If
        End Set
    End Property
    Private _custNr As String

    <SQLite.Column("Active")>
    Public Property Active As Boolean
        Get
            Return _active
        End Get
        Set(value As Boolean)
            ' A new Address starts with Active False, so assigning False before any True raises no
            ' event.
            If Not Equals(_active, value) Then
                _active = value
                OnPropertyChanged("Active")
            End If
        End Set
    End Property
    Private _active As Boolean

    <SQLite.Column("Desc")>
    Public Property Desc As String
        Get
            Return _desc
        End Get
        Set(value As String)
            If Not Equals(_desc, value) Then
                _desc = value
                OnPropertyChanged("Desc")
            End If
        End Set
    End Property
    Private _desc As String

    <SQLite.Column("CompanyNr")>
    Public Property CompanyNr As Integer
        Get
            Return _companyNr
        End Get
        Set(value As Integer)
            If Not Equals(_companyNr, value) Then
                _companyNr = value
                OnPropertyChanged("CompanyNr")
            End If
        End Set
    End Property
    Private _companyNr As Integer

    <SQLite.Column("DateEdited")>
    Public Property DateEdited As Date
        Get
            Return _dateEdited
        End Get
        Set(value As Date)
            ' DateTime equality compares only ticks and ignores Kind. Assigning the same instant
            ' with a different Kind is therefore treated as unchanged: the old value, including
            ' its Kind, stays in the field and no event fires. A fresh instance holds
            ' Date.MinValue.
            If Not Equals(_dateEdited, value) Then
                _dateEdited = value
                OnPropertyChanged("DateEdited")
            End If
        End Set
    End Property
    Private _dateEdited As Date

    <SQLite.Column("UserEdited")>
    Public Property UserEdited As String
        Get
            Return _userEdited
        End Get
        Set(value As String)
            If Not Equals(_userEdited, value) Then
                _userEdited = value
                OnPropertyChanged("UserEdited")
            End If
        End Set
    End Property
    Private _userEdited As String

    'property changed interface implementation
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every setter calls this after writing its field. With no subscribers RaiseEvent does
    ''' nothing. Because the method is Overridable, a derived class can add work per property, but
    ''' it must call this base method to keep the event firing.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Produces display text, not a parseable format. Each non-empty name part is followed by a
    ''' space and a comma is always inserted, then come street with a trailing comma, zip with a
    ''' trailing space, and place. Example: Name1 "Alpha", Name2 empty, Name3 Nothing, Street "Main
    ''' 1", Zip "1234", Place "Town" gives "Alpha , Main 1, 1234 Town".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder()
        If Not String.IsNullOrEmpty(Name1) Then sb.Append(Name1 & " ")
        If Not String.IsNullOrEmpty(Name2) Then sb.Append(Name2 & " ")
        If Not String.IsNullOrEmpty(Name3) Then sb.Append(Name3 & " ")
        ' This separator is appended unconditionally, so an Address with every field empty returns
        ' ", " and one with no names starts with the comma.
        sb.Append(", ")
        If Not String.IsNullOrEmpty(Street) Then sb.Append(Street & ", ")
        If Not String.IsNullOrEmpty(Zip) Then sb.Append(Zip & " ")
        ' Place gets no trailing separator, while a Zip without a Place leaves the result ending
        ' in a space.
        If Not String.IsNullOrEmpty(Place) Then sb.Append(Place)
        Return sb.ToString()
    End Function

End Class
