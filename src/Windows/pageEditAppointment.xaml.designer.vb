<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public Class pageEditAppointment
    Inherits System.Windows.Controls.Page
    Implements System.Windows.Markup.IComponentConnector
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",14)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ActionMenu As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",33)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents btnBack As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",42)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents btnSave As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",55)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txtLocation As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",56)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txtLocationDSE As System.Windows.Media.Effects.DropShadowEffect
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",57)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents dtpStartDate As System.Windows.Controls.DatePicker
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",58)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents dtpStartDateDSE As System.Windows.Media.Effects.DropShadowEffect
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",63)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents dtpEndDate As System.Windows.Controls.DatePicker
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",64)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents dtpEndDateDSE As System.Windows.Media.Effects.DropShadowEffect
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",94)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cboStartTime As System.Windows.Controls.ComboBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",95)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cboStartTimeDSE As System.Windows.Media.Effects.DropShadowEffect
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",102)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cboEndTime As System.Windows.Controls.ComboBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",103)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cboEndTimeDSE As System.Windows.Media.Effects.DropShadowEffect
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",110)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cbAllDay As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",112)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cbDone As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",116)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txtTitle As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",117)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TitleOutterGlowEffect As System.Windows.Media.Effects.DropShadowEffect
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",119)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents txtNote As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",120)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextOutterGlowEffect As System.Windows.Media.Effects.DropShadowEffect
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",123)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents lblCharsLeft As System.Windows.Controls.Label
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",128)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents SavedNotice As System.Windows.Controls.Label
    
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
        Dim resourceLocater As System.Uri = New System.Uri("/OrganizeMeWPF;component/windows/pageeditappointment.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",1)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
        #End ExternalSource
    End Sub
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Sub System_Windows_Markup_IComponentConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            
            #ExternalSource("..\..\..\Windows\pageEditAppointment.xaml",12)
            AddHandler CType(target,pageEditAppointment).PreviewKeyDown, New System.Windows.Input.KeyEventHandler(AddressOf Me.pageEditAppointment_PreviewKeyDown)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 2) Then
            Me.ActionMenu = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 3) Then
            Me.btnBack = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 4) Then
            Me.btnSave = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 5) Then
            Me.txtLocation = CType(target,System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 6) Then
            Me.txtLocationDSE = CType(target,System.Windows.Media.Effects.DropShadowEffect)
            Return
        End If
        If (connectionId = 7) Then
            Me.dtpStartDate = CType(target,System.Windows.Controls.DatePicker)
            Return
        End If
        If (connectionId = 8) Then
            Me.dtpStartDateDSE = CType(target,System.Windows.Media.Effects.DropShadowEffect)
            Return
        End If
        If (connectionId = 9) Then
            Me.dtpEndDate = CType(target,System.Windows.Controls.DatePicker)
            Return
        End If
        If (connectionId = 10) Then
            Me.dtpEndDateDSE = CType(target,System.Windows.Media.Effects.DropShadowEffect)
            Return
        End If
        If (connectionId = 11) Then
            Me.cboStartTime = CType(target,System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 12) Then
            Me.cboStartTimeDSE = CType(target,System.Windows.Media.Effects.DropShadowEffect)
            Return
        End If
        If (connectionId = 13) Then
            Me.cboEndTime = CType(target,System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 14) Then
            Me.cboEndTimeDSE = CType(target,System.Windows.Media.Effects.DropShadowEffect)
            Return
        End If
        If (connectionId = 15) Then
            Me.cbAllDay = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 16) Then
            Me.cbDone = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 17) Then
            Me.txtTitle = CType(target,System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 18) Then
            Me.TitleOutterGlowEffect = CType(target,System.Windows.Media.Effects.DropShadowEffect)
            Return
        End If
        If (connectionId = 19) Then
            Me.txtNote = CType(target,System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 20) Then
            Me.TextOutterGlowEffect = CType(target,System.Windows.Media.Effects.DropShadowEffect)
            Return
        End If
        If (connectionId = 21) Then
            Me.lblCharsLeft = CType(target,System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 22) Then
            Me.SavedNotice = CType(target,System.Windows.Controls.Label)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
