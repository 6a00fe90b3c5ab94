''' <summary>
''' Runs code that may show message boxes, answers each one with its default button, and gives
''' their texts, so that a test is not left waiting at a modal box.
''' </summary>
Friend Module MessageBoxes
    Friend Function Answered(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                                           Dim message = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                           texts.Add(If(message Is Nothing, box.Text, CStr(message.GetValue(box))))
                                           Dim first = box.Controls.OfType(Of Button)().FirstOrDefault()
                                           If first IsNot Nothing Then first.PerformClick() Else box.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function
End Module

''' <summary>Answers the file dialog that code opens with a file, and its message boxes as Answered does.</summary>
Friend Module FileDialogs
    Friend Function AnsweredWithFile(fileName As String, action As Action) As List(Of String)
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "DialogForm").ToList()
                                           timer.Stop()
                                           dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.Text = "").Text = fileName
                                           dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                                       Next
                                   End Sub
            timer.Start()
            Return Answered(action)
        End Using
    End Function
End Module
