' Plain stand-in for Xceed's WPF toolkit (Extended WPF Toolkit; no registry here serves it), built
' on WPF's own controls: only the BusyIndicator that Experimenter uses. It shows its content;
' IsBusy is kept as a dependency property and draws no busy overlay.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/toolkit", "Xceed.Wpf.Toolkit")>

Namespace Xceed.Wpf.Toolkit

    Public Class BusyIndicator
        Inherits ContentControl

        Public Shared ReadOnly IsBusyProperty As DependencyProperty =
            DependencyProperty.Register("IsBusy", GetType(Boolean), GetType(BusyIndicator), New PropertyMetadata(False))

        Public Property IsBusy As Boolean
            Get
                Return CBool(GetValue(IsBusyProperty))
            End Get
            Set(value As Boolean)
                SetValue(IsBusyProperty, value)
            End Set
        End Property
    End Class

End Namespace
