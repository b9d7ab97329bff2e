Public Class ErrorMessageControl
    Sub New()

        ' Called before InitializeComponent, so it takes effect before this control's XAML is
        ' loaded.
        Ixtelix.Core.Resolver.AddResolveEventHandler(Nothing)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub

End Class
