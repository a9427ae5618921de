''' <summary>
''' Startup position 5; the host ties this class to the workbook sheet Sheet5.
''' </summary>
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(5)> _
Public NotInheritable Class Sheet5
    Inherits Microsoft.Office.Tools.Excel.WorksheetBase

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet5", "Sheet5")
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet5 = Me
    End Sub

End Class
