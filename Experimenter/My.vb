Namespace My
    ''' <summary>
    ''' The project's own My module (MyType Custom): the running WPF application and its settings.
    ''' </summary>
    <HideModuleName>
    Friend Module MyWpfExtension
        Friend ReadOnly Property Application As Application
            Get
                Return CType(System.Windows.Application.Current, Application)
            End Get
        End Property

        Friend ReadOnly Property Settings As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
