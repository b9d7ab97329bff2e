Option Explicit On
Option Infer On
Imports Ixtelix.Data
Imports Ixtelix.Core
Imports Gallanix.App
Imports Gallanix.Dal
Imports Api.Common.App
Imports Api.BaseData
''' <summary>
''' Fahrer
''' </summary>
Partial Public Class Driver

#Region "Custom Public Code"

#End Region

#Region "Custom Protected Code"

#End Region

#Region "Custom Behaviours"

#End Region

End Class
