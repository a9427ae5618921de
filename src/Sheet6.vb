''' <summary>
''' Startup position 6; the host ties this class to the workbook sheet Sheet6.
''' </summary>
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(6)> _
Public NotInheritable Class Sheet6
    Inherits Microsoft.Office.Tools.Excel.WorksheetBase

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet6", "Sheet6")
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet6 = Me
    End Sub

End Class
