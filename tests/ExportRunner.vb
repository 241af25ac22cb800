Imports System.IO
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Runs an export as the calling program does, answering its windows as a user would.</summary>
Friend Module ExportRunner
    ''' <summary>Runs export. The observation dialog is changed by fill, if given, and confirmed
    ''' with OK; any other window, a message box, is closed. Returns the captions of those.</summary>
    Function Run(ByVal export As Action, Optional ByVal fill As Action(Of DiniObsInfor) = Nothing) As List(Of String)
        Dim closed As New List(Of String), answered As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each form In Application.OpenForms.Cast(Of Form).Where(Function(f) answered.Add(f)).ToList()
                        If TypeOf form Is DiniObsInfor Then
                            fill?.Invoke(DirectCast(form, DiniObsInfor))
                            ' Clicked after this tick returns, so that the timer ticks again in a message box.
                            form.BeginInvoke(New Action(AddressOf DirectCast(form.Controls.Find("BtnOK", True)(0), Button).PerformClick))
                        Else
                            closed.Add(form.Text)
                            form.Close()
                        End If
                    Next
                End Sub
            timer.Start()
            export()
        End Using
        Return closed
    End Function

    Function NewWorkbookPath() As String
        Return Path.Combine(Path.GetTempPath(), "survey-" & Guid.NewGuid().ToString("N") & ".xml")
    End Function

    ''' <summary>The sheet of the workbook that an export left in its file.</summary>
    Function ReadSheet(ByVal file As String, ByVal name As String) As Excel.Worksheet
        Return New Excel.Application().Workbooks.Open(file).Sheets(name)
    End Function
End Module
