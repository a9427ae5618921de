' Stand-in for the Office runtime's host items (Microsoft.Office.Tools.Excel), their
' controls, Microsoft.Office.Core.RibbonControlSize and the StartupObjectAttribute: only the
' members that iDXF Org's host items call.
Imports InteropExcel = Microsoft.Office.Interop.Excel

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime
    ''' <summary>The order in which the host creates a host item.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute
        Public ReadOnly Property Order As Integer

        Public Sub New(ByVal order As Integer)
            Me.Order = order
        End Sub
    End Class
End Namespace

Namespace Microsoft.Office.Core
    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum
End Namespace

Namespace Microsoft.Office.Tools
    ''' <summary>A document's data cache; the host here keeps none.</summary>
    Public Interface ICachedDataHost
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(ByVal hostItem As Object)
        Sub StartCaching(ByVal hostItem As Object, ByVal memberName As String)
        Sub StopCaching(ByVal hostItem As Object, ByVal memberName As String)
        Function IsCached(ByVal hostItem As Object, ByVal memberName As String) As Boolean
        Function NeedsFill(ByVal hostItem As Object, ByVal memberName As String) As Boolean
    End Interface
End Namespace

Namespace Microsoft.Office.Tools.Excel

    ''' <summary>Handed to the host items by the host; ties them to the open workbook.</summary>
    Public Class Factory
        Friend ReadOnly Application As InteropExcel.Application
        Private ReadOnly _ribbonFactory As New Ribbon.RibbonFactory()

        Friend Sub New(ByVal application As InteropExcel.Application)
            Me.Application = application
        End Sub

        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return _ribbonFactory
        End Function
    End Class

    ''' <summary>What the workbook and its sheets share: start-up steps and events.</summary>
    Public MustInherit Class HostItemBase
        Private ReadOnly _factory As Factory
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New(ByVal factory As Factory, ByVal serviceProvider As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String)
            _factory = factory
            Me.HostContext = serviceProvider
        End Sub

        Public ReadOnly Property Application As InteropExcel.Application
            Get
                Return _factory.Application
            End Get
        End Property

        Protected ReadOnly Property DataHost As ICachedDataHost
            Get
                Return Nothing
            End Get
        End Property

        Protected ReadOnly Property ItemProvider As Object
            Get
                Return Me
            End Get
        End Property

        Protected ReadOnly Property HostContext As IServiceProvider

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Sub BeginInit()
        End Sub

        Protected Sub EndInit()
        End Sub

        Protected Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Friend Sub RunInitialize()
            Initialize()
        End Sub

        Friend Sub RunDataBindings()
            InitializeDataBindings()
        End Sub

        Friend Sub RunFinish()
            FinishInitialization()
        End Sub

        Friend Sub RaiseShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub
    End Class

    Public MustInherit Class WorkbookBase
        Inherits HostItemBase

        Protected Sub New(ByVal factory As Factory, ByVal serviceProvider As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String)
            MyBase.New(factory, serviceProvider, primaryCookie, identifier)
        End Sub
    End Class

    ''' <summary>
    ''' A sheet host item; identifier "SheetN" names the N-th sheet of the workbook document,
    ''' whose sheets stand in code-name order.
    ''' </summary>
    Public MustInherit Class WorksheetBase
        Inherits HostItemBase
        Friend ReadOnly Sheet As InteropExcel.Worksheet
        Friend ReadOnly Controls As New List(Of System.Windows.Forms.Control)
        Public ReadOnly Property BindingContext As New System.Windows.Forms.BindingContext()

        Protected Sub New(ByVal factory As Factory, ByVal serviceProvider As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String)
            MyBase.New(factory, serviceProvider, primaryCookie, identifier)
            Sheet = factory.Application.Sheets(CInt(identifier.Substring("Sheet".Length)) - 1)
        End Sub

        Public ReadOnly Property Range(ByVal address As String) As InteropExcel.Range
            Get
                Return Sheet.Range(address)
            End Get
        End Property

        ''' <summary>Brings this sheet up.</summary>
        Public Sub [Select]()
            Application.ActiveSheet = Sheet
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Excel.Controls
    ' The real WinForms controls, with the constructor by which a sheet places them on itself.

    Public Class Button
        Inherits System.Windows.Forms.Button
        Public Sub New(ByVal factory As Factory, ByVal itemProvider As Object, ByVal hostContext As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String, ByVal container As WorksheetBase, ByVal name As String)
            ' Every argument but the container is ignored, so the control keeps its default name
            ' and size and only joins the sheet's Controls list, whereas the Office runtime names
            ' it and places it on the sheet itself.
            container.Controls.Add(Me)
        End Sub
    End Class

    Public Class Label
        Inherits System.Windows.Forms.Label
        Public Sub New(ByVal factory As Factory, ByVal itemProvider As Object, ByVal hostContext As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String, ByVal container As WorksheetBase, ByVal name As String)
            container.Controls.Add(Me)
        End Sub
    End Class

    Public Class TextBox
        Inherits System.Windows.Forms.TextBox
        Public Sub New(ByVal factory As Factory, ByVal itemProvider As Object, ByVal hostContext As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String, ByVal container As WorksheetBase, ByVal name As String)
            container.Controls.Add(Me)
        End Sub
    End Class

    Public Class PictureBox
        Inherits System.Windows.Forms.PictureBox
        Public Sub New(ByVal factory As Factory, ByVal itemProvider As Object, ByVal hostContext As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String, ByVal container As WorksheetBase, ByVal name As String)
            container.Controls.Add(Me)
        End Sub
    End Class

End Namespace
