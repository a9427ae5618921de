''' <summary>
''' Startup position 3; the host ties this class to the workbook sheet Sheet3.
''' </summary>
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(3)> _
Public NotInheritable Class Sheet3
    Inherits Microsoft.Office.Tools.Excel.WorksheetBase

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet3", "Sheet3")
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet3 = Me
    End Sub

End Class
