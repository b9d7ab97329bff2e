' Holds one entry for grouping disposition data: a group type, an optional Guid key and a display
' text. Each constructor fills these once, and the read-only properties only expose them
' afterwards. A Nothing vehicle, order type or driver still sets the group type, but leaves Key at
' Guid.Empty and DisplayText at Nothing.
Imports Api
Imports Api.Address
Imports Api.CarsPool
Imports Api.Disposition

Public Class DispoGroupSubcategory
    Private _DisplayText As String
    Private _DispoGroupType As DispoGroupType
    Private _Key As Guid

    ''' <summary>
    ''' No entity is involved here, so Key stays Guid.Empty.
    ''' </summary>
    Public Sub New(dispoGroupType As DispoGroupType, displayText As String)
        _DisplayText = displayText
        _DispoGroupType = dispoGroupType
    End Sub

    Public Sub New(vehicle As Vehicle)
        If vehicle IsNot Nothing Then
            _Key = vehicle.Key
            _DisplayText = vehicle.Carname
        End If
        _DispoGroupType = DispoGroupType.Vehicles
    End Sub

    Public Sub New(type As DispoOrderType)
        If type IsNot Nothing Then
            _Key = type.Key
            _DisplayText = type.OrderTypeDesc
        End If
        _DispoGroupType = DispoGroupType.DispoOrderTypes
    End Sub

    ''' <summary>
    ''' The text is built as "Surname, Name" from the driver's employee contact. For example,
    ''' surname X and name Y give "X, Y".
    ''' </summary>
    Public Sub New(driver As Driver)
        _DispoGroupType = DispoGroupType.Drivers
        If driver IsNot Nothing Then
            _Key = driver.Key
            ' If the employee or contact cast fails, only the key is set and DisplayText stays
            ' Nothing.
            Dim emp As Base.Employee = TryCast(driver.Emp, Base.Employee)
            If emp IsNot Nothing Then
                Dim contact As Contact = TryCast(emp.Contact, Contact)
                If contact IsNot Nothing Then
                    _DisplayText = contact.Surname
                    ' A blank name leaves the surname as it is. A blank surname is replaced by the
                    ' name alone, so no leading comma appears.
                    If Not String.IsNullOrWhiteSpace(contact.Name) Then
                        If String.IsNullOrWhiteSpace(_DisplayText) Then
                            _DisplayText = contact.Name
                        Else
                            _DisplayText &= ", " & contact.Name
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public ReadOnly Property DispoGroupType As DispoGroupType
        Get
            Return _DispoGroupType
        End Get
    End Property

    Public ReadOnly Property Key As Guid
        Get
            Return _Key
        End Get
    End Property

    Public ReadOnly Property DisplayText As String
        Get
            Return _DisplayText
        End Get
    End Property
End Class
