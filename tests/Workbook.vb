Imports System.Reflection
Imports Microsoft.Office.Tools.Ribbon
Imports OfficeStandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The workbook opened once through the host's start-up (the sheets' Globals are write-once),
''' the ribbon it created, a fresh current directory per test, and the message boxes answered.
''' </summary>
Friend Module Workbook
    Private _host As Host

    Friend ReadOnly Property Opened As Host
        Get
            If _host Is Nothing Then
                Dim dir As String = Path.GetDirectoryName(New Uri(GetType(Workbook).Assembly.CodeBase).LocalPath)
                _host = Host.Open(GetType(Ribbon1).Assembly, Path.Combine(dir, "iDXFOrg.xlsx"))
            End If
            Return _host
        End Get
    End Property

    Friend ReadOnly Property TheRibbon As Ribbon1
        Get
            Return Opened.Ribbons.OfType(Of Ribbon1)().Single()
        End Get
    End Property

    Friend Function Sheet(ByVal name As String) As Microsoft.Office.Interop.Excel.Worksheet
        Return Opened.Sheet(name)
    End Function

    Friend Sub Click(ByVal label As String)
        TheRibbon.Tabs.SelectMany(Function(t) t.Groups).SelectMany(Function(g) g.Items).OfType(Of RibbonButton)().Single(Function(b) b.Label = label).PerformClick()
    End Sub

    ''' <summary>A new empty folder, made the current directory.</summary>
    Friend Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "idxf-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Directory.SetCurrentDirectory(dir)
        Return dir
    End Function

    ''' <summary>The names of the files in dir, in order.</summary>
    Friend Function Files(ByVal dir As String) As IEnumerable(Of String)
        Return Directory.GetFiles(dir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal)
    End Function

    Friend Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim t As Type = target.GetType()
        While t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            t = t.BaseType
        End While
        Return t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>
    ''' Runs body and answers each dialog that it shows with the next of answers: a message box
    ''' with the button of that text (OK when they run out), a file dialog with those paths, a
    ''' colour dialog with that colour. Returns the message boxes' texts in order.
    ''' </summary>
    Friend Function Answering(ByVal body As Action, ParamArray answers As Object()) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim pending As New Queue(Of Object)(answers)
        Dim timer As New Timer With {.Interval = 50}
        Dim failure As Exception = Nothing
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    Try
                        If Not f.Visible OrElse handled.Contains(f) Then Continue For
                        If f.GetType().Name = "MessageBoxForm" Then
                            handled.Add(f)
                            seen.Add(CStr(Field(f, "msgbox_text")))
                            Dim answer As String = If(pending.Count > 0, CStr(pending.Dequeue()), "OK")
                            f.Controls.OfType(Of Button)().Single(Function(b) b.Text = answer).PerformClick()
                        ElseIf f.GetType().Name = "DialogForm" Then
                            handled.Add(f)
                            Dim dialog As Object = Field(f, "owner")
                            Dim answer As Object = pending.Dequeue()
                            If TypeOf dialog Is FileDialog Then
                                Dim paths = CType(answer, String())
                                CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = If(paths.Length = 1, paths(0), String.Join(" ", paths.Select(Function(p) """" & p & """")))
                                CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                            Else
                                dialog.GetType().GetMethod("UpdateControls", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, {answer})
                                CType(Field(dialog, "okButton"), Button).PerformClick()
                            End If
                        End If
                    Catch ex As Exception
                        ' A dialog that could not be answered is closed, so the run goes on and fails.
                        failure = If(failure, ex)
                        f.Close()
                    End Try
                Next
            End Sub
        timer.Start()
        Try
            body()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New InvalidOperationException("A dialog could not be answered.", failure)
        Return seen
    End Function
End Module
