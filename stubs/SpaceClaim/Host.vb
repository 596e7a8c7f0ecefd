' Stand-in for the CAD program (SpaceClaim) as host, not the program itself: it opens one document, loads the add-in
' as the host does (Connect, Initialize, GetCustomUI) and shows the add-in's ribbon as a window of buttons.
Imports System.Windows.Forms
Imports System.Xml
Imports SpaceClaim.Api.V4

''' <summary>
''' Looks up the Command named by each tab, group and button element's command attribute in the
''' ribbon XML, refreshes each button's enabled state from Update whenever the application goes
''' idle, and calls Disconnect when the form closes.
''' </summary>
Module Host

    Sub Main(args As String())
        Window.ActiveWindow = New Window(New Document(If(args.Length > 0, IO.Path.GetFullPath(args(0)), "")))
        Dim addIn As New EdgecamCADLink.AddIn
        If Not addIn.Connect() Then Return
        addIn.Initialize()
        Dim ribbon As New XmlDocument
        ribbon.LoadXml(addIn.GetCustomUI())

        Dim form As New Form With {.AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
        Dim groups As New FlowLayoutPanel With {.AutoSize = True}
        Dim tips As New ToolTip
        form.Controls.Add(groups)
        For Each tab As XmlElement In ribbon.GetElementsByTagName("tab")
            form.Text = Command.GetCommand(tab.GetAttribute("command")).Text
        Next
        For Each group As XmlElement In ribbon.GetElementsByTagName("group")
            Dim box As New GroupBox With {.Text = Command.GetCommand(group.GetAttribute("command")).Text, .AutoSize = True,
                                        .AutoSizeMode = AutoSizeMode.GrowAndShrink}
            Dim buttons As New FlowLayoutPanel With {.AutoSize = True, .Location = New Drawing.Point(3, 16)}
            box.Controls.Add(buttons)
            groups.Controls.Add(box)
            For Each element As XmlElement In group.GetElementsByTagName("button")
                Dim command As Command = Command.GetCommand(element.GetAttribute("command"))
                Dim button As New Button With {.Text = command.Text, .Image = command.Image, .AutoSize = True,
                                               .TextImageRelation = TextImageRelation.ImageAboveText}
                tips.SetToolTip(button, command.Hint)
                AddHandler button.Click, Sub() command.Execute()
                AddHandler Application.Idle, Sub() button.Enabled = command.Update()
                buttons.Controls.Add(button)
            Next
        Next
        AddHandler form.FormClosed, Sub() addIn.Disconnect()
        Application.Run(form)
    End Sub

End Module
