' The start (the host's part, stand-in): opens the workbook document as a user opens it in
' Excel, with the iDXF Org customization in it. An argument names another copy of the document.
Module Start
    Sub Main(ByVal args As String())
        Dim document As String = If(args.Length > 0, args(0), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iDXFOrg.xlsx"))
        OfficeStandIn.Host.Run(GetType(iDXF_Org.Ribbon1).Assembly, document)
    End Sub
End Module
