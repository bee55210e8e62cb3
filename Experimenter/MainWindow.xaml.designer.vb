'''<summary>
'''MainWindow
'''</summary>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainWindow
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector
    
    
    #ExternalSource("..\..\MainWindow.xaml",7)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RadRibbon As Telerik.Windows.Controls.RadRibbonView
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",19)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents rbiNew As Telerik.Windows.Controls.RadRibbonBackstageItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",20)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents rbiOpen As Telerik.Windows.Controls.RadRibbonBackstageItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",24)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RecentDocumentList As Telerik.Windows.Controls.RadListBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",32)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents rbiExit As Telerik.Windows.Controls.RadRibbonBackstageItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",38)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents miNewOutcome As Telerik.Windows.Controls.RadRibbonButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",39)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents miNewExperiment As Telerik.Windows.Controls.RadRibbonButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",40)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents miNewPrediction As Telerik.Windows.Controls.RadRibbonButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",44)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents miEffectsSummary As Telerik.Windows.Controls.RadRibbonButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",45)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents miEffectsMatrix As Telerik.Windows.Controls.RadRibbonButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",50)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents miImportPeopleCounter As Telerik.Windows.Controls.RadRibbonButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",55)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents miEnterSerial As Telerik.Windows.Controls.RadRibbonButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",56)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents miBuyNow As Telerik.Windows.Controls.RadRibbonButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",63)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents DocumentHost As Telerik.Windows.Controls.RadPaneGroup
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\MainWindow.xaml",70)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents lbvExperiments As System.Windows.Controls.ListView
    
    #End ExternalSource
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/Experimenter;component/mainwindow.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\MainWindow.xaml",1)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
        #End ExternalSource
    End Sub
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Sub System_Windows_Markup_IComponentConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.RadRibbon = CType(target,Telerik.Windows.Controls.RadRibbonView)
            Return
        End If
        If (connectionId = 2) Then
            Me.rbiNew = CType(target,Telerik.Windows.Controls.RadRibbonBackstageItem)
            Return
        End If
        If (connectionId = 3) Then
            Me.rbiOpen = CType(target,Telerik.Windows.Controls.RadRibbonBackstageItem)
            Return
        End If
        If (connectionId = 4) Then
            Me.RecentDocumentList = CType(target,Telerik.Windows.Controls.RadListBox)
            Return
        End If
        If (connectionId = 5) Then
            Me.rbiExit = CType(target,Telerik.Windows.Controls.RadRibbonBackstageItem)
            Return
        End If
        If (connectionId = 6) Then
            Me.miNewOutcome = CType(target,Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 7) Then
            Me.miNewExperiment = CType(target,Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 8) Then
            Me.miNewPrediction = CType(target,Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 9) Then
            Me.miEffectsSummary = CType(target,Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 10) Then
            Me.miEffectsMatrix = CType(target,Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 11) Then
            Me.miImportPeopleCounter = CType(target,Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 12) Then
            Me.miEnterSerial = CType(target,Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 13) Then
            Me.miBuyNow = CType(target,Telerik.Windows.Controls.RadRibbonButton)
            Return
        End If
        If (connectionId = 14) Then
            Me.DocumentHost = CType(target,Telerik.Windows.Controls.RadPaneGroup)
            Return
        End If
        If (connectionId = 15) Then
            Me.lbvExperiments = CType(target,System.Windows.Controls.ListView)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
