' Stand-in for Microsoft.Office.Tools.Ribbon (the Office runtime's ribbon classes): only the
' members that iDXF Org's Ribbon1 and ThisRibbonCollection call.
Imports System.ComponentModel

Namespace Microsoft.Office.Tools.Ribbon

    Public Enum RibbonControlIdType
        Custom = 0
        Office = 1
    End Enum

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
        Public ReadOnly Property Control As RibbonControl

        Friend Sub New(ByVal control As RibbonControl)
            Me.Control = control
        End Sub
    End Class

    Public Delegate Sub RibbonUIEventHandler(ByVal sender As Object, ByVal e As RibbonUIEventArgs)
    Public Delegate Sub RibbonControlEventHandler(ByVal sender As Object, ByVal e As RibbonControlEventArgs)

    ''' <summary>Makes the ribbon controls and keeps the ribbons made with it.</summary>
    Public Class RibbonFactory
        Friend ReadOnly Ribbons As New List(Of RibbonBase)

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab()
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup()
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton()
        End Function

        Public Function CreateRibbonSeparator() As RibbonSeparator
            Return New RibbonSeparator()
        End Function
    End Class

    Public MustInherit Class RibbonControl
        Public Property Name As String
        Public Property Label As String

        ''' <summary>
        ''' The three layout calls do nothing in this stub, and the host window reads Tabs, Groups
        ''' and Items only once, when it opens, so ribbon changes made after that never appear,
        ''' whereas Office updates the ribbon.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType
    End Class

    Public Class RibbonTab
        Inherits RibbonControl
        Public ReadOnly Property ControlId As New RibbonControlId()
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Inherits RibbonControl
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonSeparator
        Inherits RibbonControl
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property Image As System.Drawing.Image
        Public Property ShowImage As Boolean
        Public Event Click As RibbonControlEventHandler

        ''' <summary>What the host does when the user clicks the button.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs(Me))
        End Sub
    End Class

    Public MustInherit Class RibbonBase
        Inherits Component
        Public ReadOnly Property Factory As RibbonFactory
        Public Property Name As String
        Public Property RibbonType As String
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Event Load As RibbonUIEventHandler

        Protected Sub New(ByVal factory As RibbonFactory)
            Me.Factory = factory
            factory.Ribbons.Add(Me)
        End Sub

        Friend Sub RaiseLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs())
        End Sub
    End Class

    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly _factory As RibbonFactory

        Protected Sub New(ByVal factory As RibbonFactory)
            _factory = factory
        End Sub

        Protected Function GetRibbon(Of T As RibbonBase)() As T
            Return _factory.Ribbons.OfType(Of T)().FirstOrDefault()
        End Function
    End Class

End Namespace
