' Code-behind for a licensing admin view whose grid shows one column of radio buttons for each
' root system module. When the grid first loads, a column is built for each module with a cell
' template generated from XAML text. UpdateColumns then shows or hides the columns according to
' the app type and the module flags. The view model is taken lazily from DataContext, and its
' ColumnsUpdateEvent reruns UpdateColumns. Column headers carry the module number, which
' UpdateColumns reads back.
Imports System.IO
Imports System.Xml
Imports Api
Imports Api.Licensing
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Markup

Public Class LicensingAdminControl

#Region "Declarations"
	Dim WithEvents _licensingViewModel As LicensingViewModel
#End Region

#Region "Properties"
	Private ReadOnly Property LicensingViewModel As LicensingViewModel
		Get
			' DataContext may not be set yet, so the cast is retried on every access until it
			' yields a view model. The handler is attached only on that first success.
			If _licensingViewModel Is Nothing Then
				_licensingViewModel = TryCast(DataContext, LicensingViewModel)
				If _licensingViewModel IsNot Nothing Then
					AddHandler _licensingViewModel.ColumnsUpdateEvent, Sub()
																		   UpdateColumns()
																	   End Sub
				End If
			End If
			Return _licensingViewModel
		End Get
	End Property
#End Region

#Region "Constructors"
	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

	End Sub
#End Region

#Region "Private Events"
	Private IsLoadedDgAccesMods As Boolean = False

	Private Sub DgAccessModules_Loaded(sender As Object, e As RoutedEventArgs) Handles DgAccessModules.Loaded
		If LicensingViewModel IsNot Nothing Then
			If LicensingViewModel.AccessInfoManager IsNot Nothing Then
				' Loaded can fire again when the grid re-enters the visual tree, and the flag
				' keeps the module columns from being added twice.
				If IsLoadedDgAccesMods = False Then
					For Each sysMod In LicensingViewModel.RootSysModules
						' UpdateColumns parses this number-name header format to find the module
						' again.
						Dim col As New System.Windows.Controls.DataGridTemplateColumn With {.Header = $"{sysMod.ModuleNbr}-{sysMod.ModulName}"}
						col.CellTemplate = CreateCellTemplate(sysMod.ModuleNbr)
						DgAccessModules.Columns.Add(col)
					Next
					UpdateColumns()
					IsLoadedDgAccesMods = True
				End If
			End If
		End If
	End Sub

	Private Function CreateCellTemplate(modulenbr As Integer) As DataTemplate

		' Doubled braces are literal braces in the interpolated string, and only the module number
		' is inserted. For example, 7 gives the binding ModuleAccess[7], which calls AccessInfo's
		' string indexer with "7". The three radio buttons map AccessType to Show_Enable,
		' Show_Disable and Hidden and share a group named by the cell's ModAccessID. They are
		' enabled through AdminMode on the window's DataContext.
		Dim myTemplateString As String = $"<DataTemplate
									xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation""
									xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml""
									xmlns:AtCtrl=""http://www.ixtelix.ch/schema/presentation""
									xmlns:AppSet=""clr-namespace:Api.AppSettings;assembly=Api.AppSettings""
									xmlns:local=""clr-namespace:UI.Licensing;assembly=UI.Licensing"">
	<DataTemplate.Resources>
		<ResourceDictionary>
			<ResourceDictionary.MergedDictionaries>
				<ResourceDictionary Source=""pack://application:,,,/UI.Common;component/Themes/CommonStyles.xaml"" />
			</ResourceDictionary.MergedDictionaries>
			<AtCtrl:EnumToBooleanConverter x:Key=""EnumToBooleanConverter"" />
		</ResourceDictionary>
	</DataTemplate.Resources>

	<StackPanel Orientation=""Horizontal""
							HorizontalAlignment = ""Center""
							VerticalAlignment = ""Center""
							DataContext = ""{{Binding Path = ModuleAccess[{modulenbr}]}}""
							IsEnabled = ""{{Binding Path= DataContext.AdminMode, RelativeSource={{RelativeSource AncestorType={{x:Type Window}}}}}}"">

			<RadioButton IsChecked = ""{{Binding Path = AccessType, Converter={{StaticResource EnumToBooleanConverter}}, ConverterParameter={{x:Static AppSet:AccessType.Show_Enable}}, UpdateSourceTrigger=PropertyChanged}}""
									 GroupName = ""{{Binding ModAccessID}}""
									 Margin = ""10,5,10,5""
									 Validation.ErrorTemplate =""{{x:Null}}"" />

			<RadioButton IsChecked = ""{{Binding Path = AccessType, Converter={{StaticResource EnumToBooleanConverter}}, ConverterParameter={{x:Static AppSet:AccessType.Show_Disable}}, UpdateSourceTrigger=PropertyChanged}}""
									 GroupName = ""{{Binding ModAccessID}}"" 
									 Margin = ""10,5,10,5""
									 Validation.ErrorTemplate =""{{x:Null}}"" />

			<RadioButton IsChecked = ""{{Binding Path = AccessType, Converter={{StaticResource EnumToBooleanConverter}}, ConverterParameter={{x:Static AppSet:AccessType.Hidden}}, UpdateSourceTrigger=PropertyChanged}}""
									 GroupName = ""{{Binding ModAccessID}}"" 
									 Margin = ""10,5,10,5"" 
									 Validation.ErrorTemplate =""{{x:Null}}"" />

	</StackPanel>
	</DataTemplate>"


		Dim stringReader = New StringReader(myTemplateString)
		Try
			' If the XAML fails to parse, Nothing is returned and becomes the column's cell
			' template.
			Return CType(XamlReader.Load(XmlReader.Create(stringReader)), DataTemplate)
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	Friend Sub UpdateColumns()
		If DgAccessModules IsNot Nothing AndAlso LicensingViewModel IsNot Nothing Then
			For Each col In DgAccessModules.Columns
				' A column headed Controls is not a module column and keeps its visibility.
				If CStr(col.Header) = "Controls" Then Continue For
				' The first run of digits in the header is the module number; for example, 12-Name
				' gives 12.
				Dim Match = Regex.Match(CStr(col.Header), "\d+").Value
				Dim sysmod = LicensingViewModel.RootSysModules.FindItem("ModuleNbr", Integer.Parse(Match))
				' A column is visible only when the module is Show_Enable for the current app type
				' and not flagged inactive for that app. App types other than these two leave
				' visibility unchanged.
				If LicensingViewModel.AppType = AppType.disposal Then
					If sysmod.AccessType = AppSettings.AccessType.Show_Enable Then
						If sysmod.InactiveDisposalApp Then
							col.Visibility = Visibility.Collapsed
						Else
							col.Visibility = Visibility.Visible
						End If
					Else
						col.Visibility = Visibility.Collapsed
					End If
				End If
				If LicensingViewModel.AppType = AppType.Invocing_App Then
					If sysmod.AccessTypeInvoice = AppSettings.AccessType.Show_Enable Then
						If sysmod.InactiveInvoicingApp Then
							col.Visibility = Visibility.Collapsed
						Else
							col.Visibility = Visibility.Visible
						End If
					Else
						col.Visibility = Visibility.Collapsed
					End If
				End If
			Next
		End If
	End Sub

	Private Sub BtnClose_Click(sender As Object, e As RoutedEventArgs)
		UIHelper.GetWindow(Me).Close()
	End Sub

#End Region

End Class
