'''<summary>
'''AddEvent
'''</summary>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AddEvent
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector
    
    '''<summary>
    '''dgEvent Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents dgEvent As Global.System.Windows.Controls.DataGrid
    
    '''<summary>
    '''cmdSave Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdSave As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''cmdCancel Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdCancel As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''cmdDeleteEvent Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdDeleteEvent As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''cmdNew Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdNew As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''cmdDelete Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdDelete As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''cmdImportOccurance Control
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdImportOccurance As Global.System.Windows.Controls.Button
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements Global.System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater As System.Uri = New System.Uri("/Experimenter;component/windows/addevent.xaml", System.UriKind.Relative)
        
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Sub System_Windows_Markup_IComponentConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.dgEvent = CType(target,Global.System.Windows.Controls.DataGrid)
            Return
        End If
        If (connectionId = 2) Then
            Me.cmdSave = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 3) Then
            Me.cmdCancel = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 4) Then
            Me.cmdDeleteEvent = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 5) Then
            Me.cmdNew = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 6) Then
            Me.cmdDelete = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 7) Then
            Me.cmdImportOccurance = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
