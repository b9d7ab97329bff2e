Imports System.Reflection
Imports System.Windows
Imports System.Windows.Markup

' Die XAML des Teils lädt ihre Ressourcen über "/Ixtelix.Windows.Controls;V9.0.0.0;component/...".
<Assembly: AssemblyVersion("9.0.0.0")>
' Themes/generic.xaml hält die Standardvorlagen (MainControl, OverlayControl).
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
' Zur Laufzeit geladene XAML (UI.Licensing) spricht die Steuerelemente unter diesem Namen an.
<Assembly: XmlnsDefinition("http://www.ixtelix.ch/schema/presentation", "Ixtelix.Windows.Controls")>
