Imports System.Windows
Imports System.Windows.Markup

' Themes/generic.xaml hält die Standardvorlagen (MainControl, OverlayControl).
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
' Zur Laufzeit geladene XAML (UI.Licensing) spricht die Steuerelemente unter diesem Namen an.
<Assembly: XmlnsDefinition("http://www.ixtelix.ch/schema/presentation", "Ixtelix.Windows.Controls")>
' Ältere Masken (UI.Invoice) sprechen sie unter diesem Namen an.
<Assembly: XmlnsDefinition("http://schemas.ixtelix.nl/winfx/2007/xaml", "Ixtelix.Windows.Controls")>
