' Supplies the behaviour half of the Driver and DriverGroup row classes: display text, checks run
' before saving, and hooks for dependent data. A driver's text joins employee, group and licence,
' while a group's text is its internal description.
Option Explicit On
Option Infer On
Imports Ixtelix.Data
Imports Ixtelix.Core
Imports Gallanix.App
Imports Gallanix.Dal
Imports Api.Common.App
Imports Api.BaseData
Partial Public Class Driver
	Inherits DataRowObject(Of CarsPoolManager)

	''' <summary>
	''' Fahrer
	''' </summary>
	Public Overrides Function ToString() As String
		' Each part is appended only when present, so employee "A", no group and licence "L" give
		' "A L".
		Dim ts As New System.Text.StringBuilder()
		If EmpKey <> Nothing Then
			ts.Append($"{Emp?.ToString()} ")
		End If
		If Group IsNot Nothing Then
			ts.Append($"{Group?.ToString()} ")
		End If
		If Not DriverLicense Is Nothing Then
			ts.Append(DriverLicense)
		End If
		Return ts.ToString()
	End Function

	''' <summary>
	''' Validating
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		Dim Result As Boolean = True

		'Pflichtfeld
		If EmpKey = Nothing Then
			Result = False
			SetColumnError("Es muss einen Mitarbeiter angegeben werden", "EmpKey")
		Else
			If Manager?.Drivers.Exists(EmpKey) Then
				Result = False
				SetColumnError("Der ausgewählte Mitarbeiter wurde schon einmal verwendet", "EmpKey")
			End If
		End If

		Return Result

	End Function

	''' <summary>
	''' DeleteReferenceData
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean

		' No dependent rows are handled here, and True reports success to the caller.
		Return True

	End Function 'DeleteReferenceData

	''' <summary>
	''' SaveReferenceData
	''' </summary>
	Protected Overrides Function SaveReferenceData() As Boolean

		Return True

	End Function 'SaveReferenceData

End Class 'Driver

Partial Public Class DriverGroup
	Inherits DataRowObject(Of CarsPoolManager)

	''' <summary>
	''' Fahrergruppenintern
	''' </summary>
	Public Overrides Function ToString() As String
		Return DescInternal
	End Function

	''' <summary>
	''' Validating
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		Return True

	End Function

	''' <summary>
	''' DeleteReferenceData
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean

		Return True

	End Function 'DeleteReferenceData

	''' <summary>
	''' SaveReferenceData
	''' </summary>
	Protected Overrides Function SaveReferenceData() As Boolean

		Return True

	End Function 'SaveReferenceData

End Class 'DriverGroup
