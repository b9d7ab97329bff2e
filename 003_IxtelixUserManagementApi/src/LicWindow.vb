' Describes one application window for access management: its name, title, attached AccessInfos,
' live UI element and a Tag that packs its menu placement. GroupName, SortOrderMenu and MenuName
' parse that Tag on each read, and ToString shows MenuName.
Imports System.Windows

''' <summary>
''' exe ni icindeki belli guruplara gore windowlarin tanimlari bu class-da lokal olarak tutulur
''' </summary>
Public Class LicWindow
    ''' <summary>
    ''' Nothing when the instance is built through the parameterless constructor.
    ''' </summary>
    Private _AccessInfoManager As AccessInfoManager

    Sub New(ByVal accInfoMngr As AccessInfoManager)
        MyBase.New()

        _AccessInfoManager = accInfoMngr
    End Sub

    ''' <summary>
    ''' serialization isleminde nulluk gerekli
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property AccessInfoManager() As AccessInfoManager
        Get
            Return _AccessInfoManager
        End Get
    End Property

    ''' <summary>
    ''' bunun serialize olmasi lazim
    ''' </summary>
    Private _WinName As String
    Public Property WinName() As String
        Get
            Return _WinName
        End Get
        Set(ByVal value As String)
            _WinName = value
        End Set
    End Property

    Private _WinTitle As String
    Public Property WinTitle() As String
        Get
            Return _WinTitle
        End Get
        Set(ByVal value As String)
            _WinTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Created per instance and exposed read-only, so callers fill this collection in place rather
    ''' than replacing it.
    ''' </summary>
    Private _AccessInfos As New AccessInfos
    Public ReadOnly Property AccessInfos() As AccessInfos
        Get
            Return _AccessInfos
        End Get
    End Property

    ''' <summary>
    ''' Read as "order|group|menu": "3|Reports|Sales" gives SortOrderMenu 3, GroupName "Reports" and
    ''' MenuName "Sales".
    ''' </summary>
    Private _Tag As String
    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(ByVal value As String)
            _Tag = value
        End Set
    End Property

    Private _UIWindow As FrameworkElement
    Public Property UIWindow() As FrameworkElement
        Get
            Return _UIWindow
        End Get
        Set(value As FrameworkElement)
            _UIWindow = value
        End Set
    End Property


    ''' <summary>
    ''' A non-empty Tag needs a second part or the indexing throws; a window without a Tag goes into
    ''' the "Others" group.
    ''' </summary>
    Public ReadOnly Property GroupName() As String
        Get
            If Not String.IsNullOrEmpty(Tag) Then
                Return Tag.Split("|"c)(1)
            Else
                Return "Others"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The first part must parse as an Integer; untagged windows get Integer.MaxValue so they sort
    ''' after every tagged one.
    ''' </summary>
    Public ReadOnly Property SortOrderMenu() As Integer
        Get
            If Not String.IsNullOrEmpty(Tag) Then
                Return Integer.Parse(Tag.Split("|"c).First())
            Else
                Return Integer.MaxValue
            End If
        End Get
    End Property
    ''' <summary>
    ''' A non-empty Tag needs a third part; untagged windows fall back to WinName.
    ''' </summary>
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
