Imports System.Text
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data.Core


Public Class ShemaView
    Inherits BaseDBObject
    Implements IComparable(Of ShemaView)

#Region "Properties"
    Private _Catalog As String
    Public Property Catalog() As String
        Get
            Return _Catalog
        End Get
        Set(ByVal Value As String)
            _Catalog = Value
        End Set
    End Property

    Private _Schema As String
    Public Property Schema() As String
        Get
            Return _Schema
        End Get
        Set(ByVal Value As String)
            _Schema = Value
        End Set
    End Property

    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
#End Region 'Properties


#Region "Constructors"
    Public Sub New(dbAppType As DBAppType)
        MyBase.New(dbAppType)
        ' Do not edit or add any code in this sub!!!!
        ' To define you own New use a partial class
    End Sub


#End Region 'Constructors

#Region "Methods"


    Public Overrides Function ToString() As String
        Dim ret As StringBuilder = New StringBuilder()
        ret.Append(Me.Name)
        Return ret.ToString()

    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing OrElse Not Me.GetType().Equals(obj.GetType()) Then
            Return False
        Else
            Dim remote As ShemaView = CType(obj, ShemaView)

            If Not String.Equals(Me.Catalog, remote.Catalog, StringComparison.CurrentCultureIgnoreCase) Then
                Return False
            End If

            If Not String.Equals(Me.Schema, remote.Schema, StringComparison.CurrentCultureIgnoreCase) Then
                Return False
            End If

            If Not String.Equals(Me.Name, remote.Name, StringComparison.CurrentCultureIgnoreCase) Then
                Return False
            End If

            Return True
        End If
    End Function


    Public Function CompareTo(ByVal other As ShemaView) As Integer Implements IComparable(Of ShemaView).CompareTo

        Return ShemaView.Compare(Me, other)

    End Function


    Public Shared Function Compare(ByVal a As ShemaView, ByVal b As ShemaView) As Integer

        If a Is Nothing Then
            If b Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        Else
            If b Is Nothing Then
                Return 1
            Else
                Dim ret As Int32

                ret = String.Compare(a.Catalog, b.Catalog)
                If ret <> 0 Then
                    Return ret
                End If

                ret = String.Compare(a.Schema, b.Schema)
                If ret <> 0 Then
                    Return ret
                End If

                ret = String.Compare(a.Name, b.Name)
                Return ret
            End If
        End If

    End Function


#End Region 'Methods

End Class
