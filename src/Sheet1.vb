''' <summary>
''' Wraps the workbook's Sheet1 worksheet as a host object for Office tools. Initialize first
''' registers the sheet in Globals.Sheet1, then restores any cached data and runs the control,
''' component and data setup steps in that order. InitializeDataBindings wraps binding between
''' BeginInit and EndInit, and FinishInitialization raises Startup. The caching helpers each forward
''' to DataHost with this sheet as owner.
''' </summary>
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(1), _
 System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public NotInheritable Class Sheet1
    Inherits Microsoft.Office.Tools.Excel.WorksheetBase

    ''' <summary>
    ''' Hands the factory and service provider to the base and passes "Sheet1" for both of the
    ''' base's string arguments.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet1", "Sheet1")
    End Sub

    ''' <summary>
    ''' Order matters here. The base is initialized first, and the sheet is then stored in Globals
    ''' before any further setup, so code run by the later steps can already reach Globals.Sheet1.
    ''' Because that setter is write-once, initializing a second Sheet1 instance throws
    ''' NotSupportedException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet1 = Me
        ' Turns on visual styles for Windows Forms controls shown afterwards in this process.
        Global.System.Windows.Forms.Application.EnableVisualStyles()
        Me.InitializeCachedData()
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
    End Sub

    ''' <summary>
    ''' Calls OnStartup, which raises the Startup event that Sheet1_Startup handles.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    Protected Overrides Sub FinishInitialization()
        Me.OnStartup()
    End Sub

    ''' <summary>
    ''' Wraps BindToData between BeginInit and EndInit so that binding takes place inside one
    ''' initialization block.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub InitializeDataBindings()
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitializeCachedData()
        ' With no data host there is no cached data to restore, so the method simply returns.
        ' Cached values are copied into this sheet only when the host's cache is initialized.
        If (Me.DataHost Is Nothing) Then
            Return
        End If
        If Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    ''' <summary>
    ''' Has no body, so its step at the end of Initialize does nothing; setup placed here would run
    ''' after controls and components.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    Private Sub InitializeData()
    End Sub

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    Private Sub BindToData()
    End Sub

    ''' <summary>
    ''' Forwards to DataHost without the Nothing check that InitializeCachedData makes, so DataHost
    ''' must exist whenever StartCaching, StopCaching, IsCached or NeedsFill is called.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StartCaching(ByVal MemberName As String)
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub BeginInitialization()
        Me.BeginInit()
    End Sub

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub EndInitialization()
        Me.EndInit()
    End Sub

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitializeControls()
    End Sub

    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeComponents()
    End Sub

    ''' <summary>
    ''' Asks DataHost whether the named member still needs to be filled, and passes this sheet as
    ''' its owner.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    ''' <summary>
    ''' Handles the Startup event raised from FinishInitialization; the handler is empty, so startup
    ''' does no work specific to this sheet.
    ''' </summary>
    Private Sub Sheet1_Startup() Handles MyBase.Startup

    End Sub

    ''' <summary>
    ''' Handles Shutdown; the handler is empty, so nothing is released or saved here.
    ''' </summary>
    Private Sub Sheet1_Shutdown() Handles MyBase.Shutdown

    End Sub

End Class
