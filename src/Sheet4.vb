''' <summary>
''' Startup position 4; the host ties this class to the workbook sheet Sheet4.
''' </summary>
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(4)> _
Public NotInheritable Class Sheet4
    Inherits Microsoft.Office.Tools.Excel.WorksheetBase

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet4", "Sheet4")
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet4 = Me
    End Sub

End Class
