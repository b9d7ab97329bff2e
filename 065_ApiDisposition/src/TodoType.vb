Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data

<EntityClassMetadata(TableName:="tblTodoTypes", DataTableName:="TodoTypes", FilteringOnServer:=True, ConflictOption:=ConflictOption.OverwriteChanges)>
<DisplayName("Notiztypen")>
<Description("Tabelle: tblTodoTypes. Table for storing types to be defined in the todolist")>
<GridEditable(False)>
Public Class TodoType
	Inherits DataRowObject(Of DispositionManager)


	''' <summary>Aktivitäten</summary>
	<DisplayName("Aktivitäten")>
	<Browsable(False)>
	Public ReadOnly Property Todos() As Todos
		Get
			If GetRelObject(Of Todos)(NameOf(Todos)) Is Nothing Then
				SetRelObject(NameOf(Todos), New Todos(Manager, Me))
			End If
			Return GetRelObject(Of Todos)(NameOf(Todos))
		End Get
	End Property


	''' <summary>Key</summary>
	''' <remarks>Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1></remarks>
	<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
	<Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<DisplayName("Key")>
	<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
	<Editable(True)>
	<Browsable(False)>
	Public ReadOnly Property Key() As Guid
		Get
			' The primary key has no setter in this class, so callers cannot change it through
			' this property.
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property


	''' <summary>Aktivität (Beschreibung der Aktivität)</summary>
	''' <remarks>Feld: Text. description of todo <caption=Aktivität> <fielduse=mand> <prompt=Beschreibung der Aktivität> <sort=2></remarks>
	<EntityMemberMetadata(FieldName:="Text", Usage:=Usage.Mandatory, MaxLength:=250)>
	<Display(Name:="Aktivität", Description:="description of todo", ShortName:="Aktivität", Prompt:="Beschreibung der Aktivität", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<DisplayName("Aktivität")>
	<Description("Feld: Text. description of todo <caption=Aktivität> <fielduse=mand> <prompt=Beschreibung der Aktivität> <sort=2>")>
	<Editable(True)>
	<Required()>
	<Browsable(True)>
	Property Text() As String
		Get
			' Passes "" as the fallback value, so callers and ToString get an empty string rather
			' than Nothing when the column holds no value.
			Return GetRowValue(Of String)("Text", "")
		End Get
		Set(ByVal value As String)
			SetRowValue(Of String)("Text", value)
		End Set
	End Property


	''' <remarks>Feld: NotePrioKey. Priority form priority table from tblpriority <caption=Priorität> <fielduse=mand> <prompt=Priorität der Aktivität> <sort=3></remarks>
	<EntityMemberMetadata(FieldName:="NotePrioKey", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblNotePrio", PkFieldName:="Key")>
	<Display(Name:="Priorität", Description:="Priority form priority table from tblpriority", ShortName:="Priorität", Prompt:="Priorität der Aktivität", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<DisplayName("Priorität")>
	<Description("Feld: NotePrioKey. Priority form priority table from tblpriority <caption=Priorität> <fielduse=mand> <prompt=Priorität der Aktivität> <sort=3>")>
	<Editable(False)>
	<Required()>
	<Browsable(False)>
	Public Property NotePrioKey() As Guid?
		Get
			' The key is nullable, so a row with no priority reads as Nothing here.
			Return GetRowValue(Of Guid?)("NotePrioKey")
		End Get
		Set(ByVal value As Guid?)
			' Also passes NameOf(NotePrio), the name under which the resolved priority object is
			' cached by the NotePrio property.
			SetRowValue(Of Guid?)("NotePrioKey", value, NameOf(NotePrio))
		End Set
	End Property

	''' <summary>Priorität</summary>
	''' <remarks>Feld: NotePrioKey. Priority form priority table from tblpriority <caption=Priorität> <fielduse=mand> <prompt=Priorität der Aktivität> <sort=3></remarks>
	<EntityMemberMetadata(FieldName:="NotePrioKey", Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblNotePrio", PkFieldName:="Key")>
	<Display(Name:="Priorität", Description:="Priority form priority table from tblpriority", ShortName:="Priorität", Prompt:="Priorität der Aktivität", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<DisplayName("Priorität")>
	<Description("Feld: NotePrioKey. Priority form priority table from tblpriority <caption=Priorität> <fielduse=mand> <prompt=Priorität der Aktivität> <sort=3>")>
	<Editable(True)>
	<Required()>
	<Browsable(True)>
	Public ReadOnly Property NotePrio As DataRowObject
		Get
			' Resolves the priority by searching CrmDmsManager.NotePrios for NotePrioKey, but only
			' while nothing is cached. If any link of Manager, Application or CrmDmsManager is
			' Nothing, it returns Nothing without caching anything. If FindItem finds no match,
			' the cache still holds Nothing, so the next read searches again.
			If GetRelObject(Of DataRowObject)(NameOf(NotePrio)) Is Nothing Then
				If Manager Is Nothing OrElse
				   Manager.Application Is Nothing OrElse
				   Manager.Application.CrmDmsManager Is Nothing Then Return Nothing
				SetRelObject(NameOf(NotePrio), Manager.Application.CrmDmsManager.NotePrios.FindItem("Key", NotePrioKey))
			End If
			Return GetRelObject(Of DataRowObject)(NameOf(NotePrio))
		End Get
	End Property

	''' <summary>Farbe</summary>
	''' <remarks>Feld: TodoColor. <caption=Farbe> <fielduse=hidden> <prompt=Farbe des Eintrages> <sort=4></remarks>
	<EntityMemberMetadata(FieldName:="TodoColor", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Display(Name:="Farbe", ShortName:="Farbe", Prompt:="Farbe des Eintrages", Order:=4, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<DisplayName("Farbe")>
	<Description("Feld: TodoColor. <caption=Farbe> <fielduse=hidden> <prompt=Farbe des Eintrages> <sort=4>")>
	<Editable(True)>
	<Browsable(True)>
	Public Property TodoColor() As String
		Get
			Return GetRowValue(Of String)("TodoColor")
		End Get

		Set(ByVal value As String)
			SetRowValue(Of String)("TodoColor", value)
		End Set
	End Property

	''' <summary>Stanard für erfassung?</summary>
	''' <value>Should this type be used by default?</value>
	''' <returns>Should this type be used by default?</returns>
	''' <remarks>Feld: IsDefault. <caption=Ist Standard> <fielduse=edit> <prompt=Ist Standard> <sort=5></remarks>
	<EntityMemberMetadata(FieldName:="IsDefault", Usage:=Usage.Edit)>
	<Display(Name:="Ist Standard", ShortName:="Ist Standard", Prompt:="Ist Standard", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<DisplayName("Ist Standard")>
	<Description("Feld: IsDefault. <caption=Ist Standard> <fielduse=edit> <prompt=Ist Standard> <sort=5>")>
	<Editable(True)>
	<Browsable(True)>
	Public Property IsDefault() As Boolean
		Get
			Return GetRowValue(Of Boolean)("IsDefault", False)
		End Get
		Set(ByVal value As Boolean)
			SetRowValue(Of Boolean)("IsDefault", value)
		End Set
	End Property


	''' <summary>Aenderungsdatum</summary>
	''' <remarks>Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=7></remarks>
	<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, Format:="g", NoSearch:=True, NoFilter:=True)>
	<Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=False)>
	<DisplayName("Aenderungsdatum")>
	<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=7>")>
	<Editable(False)>
	<Browsable(True)>
	Public ReadOnly Property DateEdited() As DateTime
		Get
			' A row with no DateEdited value reads as 1900-01-01 00:00 instead of
			' DateTime.MinValue.
			Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
		End Get
	End Property


	''' <summary>Erfasser</summary>
	''' <remarks>Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=8></remarks>
	<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=False)>
	<DisplayName("Erfasser")>
	<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=8>")>
	<Editable(False)>
	<Browsable(True)>
	Public ReadOnly Property UserEdited() As String
		Get
			' A row with no UserEdited value reads as "sys".
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

	''' <summary>
	''' Returns the same object as Manager. The Obsolete attribute only produces a warning for
	''' callers of this property.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public ReadOnly Property DispositionManager() As DispositionManager
		Get
			Return Manager
		End Get
	End Property

	<Browsable(True)>
	<[ReadOnly](True)>
	Public ReadOnly Property Myself As TodoType
		Get
			' Returns the instance itself, so a binding path can point at the whole row through a
			' property.
			Return Me
		End Get
	End Property

	Public ReadOnly Property TodoColorPreviewBrush As System.Windows.Media.SolidColorBrush
		Get
			If Not String.IsNullOrWhiteSpace(TodoColor) Then
				Dim drawingColor As System.Drawing.Color = System.Drawing.Color.FromArgb(CInt(TodoColor))
				' Copies the System.Drawing channels one by one into a WPF Media color, because
				' the two Color types do not convert directly.
				Return New System.Windows.Media.SolidColorBrush With {.Color = System.Windows.Media.Color.FromArgb(drawingColor.A, drawingColor.R, drawingColor.G, drawingColor.B)}
			End If

			' A null, empty or whitespace color yields no brush instead of an error.
			Return Nothing
		End Get
	End Property

	Protected Overrides Sub OnPropertyChanged(propertyName As String)
		Select Case propertyName
			Case "TodoColor"
				MyBase.OnPropertyChanged(NameOf(TodoColorPreviewBrush))
			Case "IsDefault"
				If IsDefault Then
					Dim itmWithIsDEfaultSet As TodoType = (From itm As TodoType In Manager.TodoTypes
						Where itm.IsDefault AndAlso Not Equals(itm.Key, Key)).FirstOrDefault

					If itmWithIsDEfaultSet IsNot Nothing Then
						itmWithIsDEfaultSet.IsDefault = False
					End If
				End If
		End Select

		' The base notification is raised after the side effects above, so listeners already see
		' the other entry cleared.
		MyBase.OnPropertyChanged(propertyName)
	End Sub

	Public Overrides Function ToString() As String
		' Shows the description text. Because Text falls back to "", this returns an empty string
		' rather than Nothing.
		Return Text
	End Function

	Protected Overrides Function Validating() As Boolean
		' This type adds no checks of its own; validation always succeeds.
		Return True
	End Function

	Protected Overrides Function DeleteReferenceData() As Boolean
		' This type has no related data to remove, so the hook just reports success.
		Return True
	End Function

	Protected Overrides Function SaveReferenceData() As Boolean
		' This type has no related data to write, so the hook just reports success.
		Return True
	End Function
End Class
