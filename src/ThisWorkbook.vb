''' <summary>
''' The workbook host item, created first (startup position 0). Its constructor hands the
''' factory to Globals before any sheet or ribbon needs it.
''' </summary>
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0)> _
Public NotInheritable Class ThisWorkbook
    Inherits Microsoft.Office.Tools.Excel.WorkbookBase

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "ThisWorkbook", "ThisWorkbook")
        Globals.Factory = factory
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.ThisWorkbook = Me
    End Sub

End Class
