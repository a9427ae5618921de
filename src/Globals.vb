' Holds shared references to the workbook, each sheet object, the Office tools factory and the
' ribbon collection, so any code in the project can reach them through Globals without passing
' them around. Each sheet's Initialize stores the sheet into its property here. Every sheet setter
' and the factory setter accept only one non-Nothing assignment and throw NotSupportedException on
' a second one. Ribbons is built lazily from the stored factory, so Factory must be set before
' Ribbons is first read.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
<CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class Globals

    ''' <summary>
    ''' Private, so the class is used only through its shared members and is never instantiated.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' A plain shared field with no write-once guard, unlike the properties below; WithEvents
    ''' allows Handles clauses on its events.
    ''' </summary>
    Friend Shared WithEvents ThisWorkbook As ThisWorkbook

    Friend Shared Property Sheet1() As Sheet1
        Get
            Return _Sheet1
        End Get
        Set(ByVal value As Sheet1)
            ' Write-once check: the first assignment is kept and any later one throws. Assigning
            ' Nothing leaves the field Nothing, so a real sheet can still be stored afterwards.
            If (_Sheet1 Is Nothing) Then
                _Sheet1 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until Sheet1.Initialize registers the sheet.
    ''' </summary>
    Private Shared _Sheet1 As Sheet1

    Friend Shared Property Sheet10() As Sheet10
        Get
            Return _Sheet10
        End Get
        Set(ByVal value As Sheet10)
            If (_Sheet10 Is Nothing) Then
                _Sheet10 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled by Sheet10.Initialize, under the same write-once rule as Sheet1.
    ''' </summary>
    Private Shared _Sheet10 As Sheet10

    Friend Shared Property Sheet11() As Sheet11
        Get
            Return _Sheet11
        End Get
        Set(ByVal value As Sheet11)
            If (_Sheet11 Is Nothing) Then
                _Sheet11 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    Private Shared _Sheet11 As Sheet11

    Friend Shared Property Sheet2() As Sheet2
        Get
            Return _Sheet2
        End Get
        Set(ByVal value As Sheet2)
            If (_Sheet2 Is Nothing) Then
                _Sheet2 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    Private Shared _Sheet2 As Sheet2

    Friend Shared Property Sheet3() As Sheet3
        Get
            Return _Sheet3
        End Get
        Set(ByVal value As Sheet3)
            If (_Sheet3 Is Nothing) Then
                _Sheet3 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    Private Shared _Sheet3 As Sheet3

    Friend Shared Property Sheet4() As Sheet4
        Get
            Return _Sheet4
        End Get
        Set(ByVal value As Sheet4)
            If (_Sheet4 Is Nothing) Then
                _Sheet4 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    Private Shared _Sheet4 As Sheet4

    Friend Shared Property Sheet5() As Sheet5
        Get
            Return _Sheet5
        End Get
        Set(ByVal value As Sheet5)
            If (_Sheet5 Is Nothing) Then
                _Sheet5 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    Private Shared _Sheet5 As Sheet5

    Friend Shared Property Sheet6() As Sheet6
        Get
            Return _Sheet6
        End Get
        Set(ByVal value As Sheet6)
            If (_Sheet6 Is Nothing) Then
                _Sheet6 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    Private Shared _Sheet6 As Sheet6

    Friend Shared Property Sheet7() As Sheet7
        Get
            Return _Sheet7
        End Get
        Set(ByVal value As Sheet7)
            If (_Sheet7 Is Nothing) Then
                _Sheet7 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    Private Shared _Sheet7 As Sheet7

    Friend Shared Property Sheet8() As Sheet8
        Get
            Return _Sheet8
        End Get
        Set(ByVal value As Sheet8)
            If (_Sheet8 Is Nothing) Then
                _Sheet8 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    Private Shared _Sheet8 As Sheet8

    Friend Shared Property Sheet9() As Sheet9
        Get
            Return _Sheet9
        End Get
        Set(ByVal value As Sheet9)
            If (_Sheet9 Is Nothing) Then
                _Sheet9 = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property
    Private Shared _Sheet9 As Sheet9

    ''' <summary>
    ''' Set once through Factory; Ribbons reads this field directly rather than the property.
    ''' </summary>
    Private Shared _factory As Microsoft.Office.Tools.Excel.Factory

    Friend Shared Property Factory() As Microsoft.Office.Tools.Excel.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Microsoft.Office.Tools.Excel.Factory)
            ' Same write-once rule as the sheet properties, so the factory cannot be replaced once
            ' it has been set.
            If (_factory Is Nothing) Then
                _factory = value
            Else
                Throw New NotSupportedException
            End If
        End Set
    End Property

    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            ' Created on first read and then reused. If _factory is still Nothing here, calling
            ' GetRibbonFactory raises NullReferenceException, so Factory must be assigned first.
            If _ThisRibbonCollection Is Nothing Then
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property
End Class
