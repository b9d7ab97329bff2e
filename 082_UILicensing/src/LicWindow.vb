' Holds the licensing description of one window: its name, an optional access manager, a
' collection of access infos and a pipe-separated Tag. The menu group, menu sort position and menu
' caption are read from that Tag. When the Tag is null or empty, the window falls back to the
' group "Others", the largest sort value and its own WinName.
Imports Ixtelix.UserManagement.UI
Imports UI.Common

Public Class LicWindow
    Private _AccessInfoManager As AccessInfoManager
    Private _WinName As String
    Private _AccessInfos As New AccessInfos

    Private _Tag As String

    Public Sub New(accInfoMngr As AccessInfoManager)
        _AccessInfoManager = accInfoMngr
    End Sub
    ''' <summary>
    ''' This constructor leaves AccessInfoManager as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub
    Public ReadOnly Property AccessInfoManager() As AccessInfoManager
        Get
            Return _AccessInfoManager
        End Get
    End Property
    Public Property WinName As String
        Get
            Return _WinName
        End Get
        Set(value As String)
            _WinName = value
        End Set
    End Property
    Public ReadOnly Property AccessInfos() As AccessInfos
        Get
            Return _AccessInfos
        End Get
    End Property
    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(value As String)
            _Tag = value
        End Set
    End Property
    Public ReadOnly Property GroupName() As String
        Get
            ' Tag is read as "sort|group|caption"; LicensingAdminWindow sets "37|group|caption",
            ' which gives the group at index 1.
            If Not String.IsNullOrEmpty(Tag) Then
                Return Tag.Split("|"c)(1)
            Else
                Return "Others"
            End If
        End Get
    End Property
    Public ReadOnly Property SortOrderMenu() As Integer
        Get
            If Not String.IsNullOrEmpty(Tag) Then
                ' The first segment is parsed as an integer, so the Tag "37|group|caption" gives
                ' 37. An empty Tag gives Integer.MaxValue, which places untagged windows after
                ' every tagged one.
                Return Integer.Parse(Tag.Split("|"c).First)
            Else
                Return Integer.MaxValue
            End If
        End Get
    End Property
    Public ReadOnly Property MenuName() As String
        Get
            If Not String.IsNullOrEmpty(Tag) Then
                Return Tag.Split("|"c)(2)
            Else
                Return WinName
            End If
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return MenuName
    End Function
End Class
