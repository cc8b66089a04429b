' The program keeps its state in modules, the current folder and the settings, so tests run one
' at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestSupport
    ''' <summary>
    ''' Makes a new empty folder the current one, where .\folder.dat is read and written.
    ''' </summary>
    Function newFolder() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "ixrora-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        IO.Directory.SetCurrentDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Writes a DXF file with one entity for each string: its name, then group codes and values,
    ''' separated by spaces.
    ''' </summary>
    Function writeDxf(ByVal folder As String, ByVal name As String, ByVal ParamArray entities() As String) As String
        Dim text As String = "0 SECTION 2 ENTITIES"
        For Each entity As String In entities
            text &= " 0 " & entity
        Next
        Dim path As String = IO.Path.Combine(folder, name)
        IO.File.WriteAllText(path, (text & " 0 ENDSEC 0 EOF ").Replace(" ", vbCrLf))
        Return path
    End Function

    ''' <summary>
    ''' Raises a control's event through its On method, as a click of the user does.
    ''' </summary>
    Sub clickOn(ByVal box As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {e})
    End Sub

    ''' <summary>
    ''' Runs action, which opens a dialog of type T, hands the dialog to look once it is shown, and
    ''' closes it.
    ''' </summary>
    Sub whileOpen(Of T As Form)(ByVal action As Action, ByVal look As Action(Of T))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As T In Application.OpenForms.OfType(Of T)().Where(Function(f) f.Visible).ToArray()
                    timer.Stop()
                    look(dialog)
                    dialog.Close()
                Next
            End Sub
        timer.Start()
        action()
        timer.Stop()
    End Sub

    ''' <summary>
    ''' Runs action, closing each message box that it opens, and returns their texts.
    ''' </summary>
    Function closeMessages(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If box.GetType().Name = "MessageBoxForm" Then
                        texts.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                        box.Close()
                    End If
                Next
            End Sub
        timer.Start()
        action()
        timer.Stop()
        Return texts
    End Function
End Module
