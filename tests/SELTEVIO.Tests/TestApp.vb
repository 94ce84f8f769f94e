Imports System.Reflection

<Assembly: CollectionBehavior(CollectionBehavior.CollectionPerAssembly)>

''' <summary>
''' Starts the program once, as its Startup event does, and shows its main window.
''' </summary>
Friend Module TestApp
    Private started As Boolean

    Friend Function MainWindow() As SELTEVIO.FEForma1
        If Not started Then
            started = True
            ' Mono 6.8 may abort at exit when xunit's shutdown watchdog starts the process's first
            ' threading timer just then; one started here spares the watchdog that start.
            Threading.Tasks.Task.Delay(1).Wait()
            SELTEVIO.StartMain.Main()
        End If
        ' Shown again after a test has quit the program.
        If Not Global.SELTEVIO.My.Forms.FEForma1.Visible Then Global.SELTEVIO.My.Forms.FEForma1.Show()
        Return Global.SELTEVIO.My.Forms.FEForma1
    End Function

    ''' <summary>
    ''' Raises a control's protected event method, as a mouse action would.
    ''' </summary>
    Friend Sub Raise(c As Control, method As String, e As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' Runs look on the modal dialog that the next action opens, then closes it.
    ''' </summary>
    Friend Sub OnDialog(Of T As Form)(look As Action(Of T))
        Dim tm As New Timer With {.Interval = 300}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault
                                If f IsNot Nothing AndAlso f.Visible Then
                                    tm.Stop()
                                    look(f)
                                    f.Close()
                                End If
                            End Sub
        tm.Start()
    End Sub

    Friend Function SelectedText(lb As ListBox) As String
        Return lb.GetItemText(lb.SelectedItem)
    End Function
End Module
