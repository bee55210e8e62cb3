''' <summary>
''' Exposes the running assembly's metadata through Info, building a new AssemblyInfo from the
''' executing assembly each time it is read.
''' </summary>
Friend Class Application
    Inherits Global.System.Windows.Application

    Friend ReadOnly Property Info As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <Global.System.Diagnostics.DebuggerHidden()>
        Get
            Return New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class
