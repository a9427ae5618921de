''' <summary>
''' Startup position 2; the host ties this class to the workbook sheet Sheet2.
''' </summary>
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(2)> _
Public NotInheritable Class Sheet2
    Inherits Microsoft.Office.Tools.Excel.WorksheetBase

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet2", "Sheet2")
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet2 = Me
    End Sub

End Class
