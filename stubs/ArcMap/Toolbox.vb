' Stand-in for the ArcMap program, its geoprocessing part: the Toolbox menu with the tools of the
' extension's function factories (category GPFunctionFactories), a tool's dialog built from its
' parameters, and the command line (a window, and `ArcMap.exe [data files...] --run ToolName
' values...`). A tool runs as ArcMap runs it: IsLicensed, then Validate, then Execute. See the README.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace ArcMap
    ''' <summary>The tools of the extension's function factories, and the runner.</summary>
    Public Class Toolbox
        Private ReadOnly m_main As MainForm
        Private ReadOnly m_factories As New List(Of IGPFunctionFactory)
        ''' <summary>One instance of each tool, in the factories' order.</summary>
        Public ReadOnly Tools As New List(Of IGPFunction)

        Public Sub New(main As MainForm)
            m_main = main
            For Each t As Type In main.Ext.Registered("GPFunctionFactories")
                Try
                    Dim factory = CType(Activator.CreateInstance(t), IGPFunctionFactory)
                    m_factories.Add(factory)
                    Dim names As IEnumGPName = factory.GetFunctionNames()
                    Dim n As IGPName = names.Next()
                    Do While n IsNot Nothing
                        Tools.Add(factory.GetFunction(n.Name))
                        n = names.Next()
                    Loop
                Catch ex As Exception
                    Console.Error.WriteLine("factory " & t.FullName & ": " & If(ex.InnerException, ex).Message)
                End Try
            Next
        End Sub

        ''' <summary>A new instance of the tool with this function name (any case) or class name.</summary>
        Public Function Find(name As String) As IGPFunction
            For Each f In m_factories
                Dim tool As IGPFunction = f.GetFunction(name)
                If tool IsNot Nothing Then Return tool
            Next
            Dim byClass = Tools.FirstOrDefault(Function(x) String.Equals(x.GetType().Name, name, StringComparison.OrdinalIgnoreCase))
            Return If(byClass Is Nothing, Nothing, Find(byClass.Name))
        End Function

        ''' <summary>Hands the focus map's layers to the framework, so a layer name serves as a value.</summary>
        Public Sub HandLayers()
            Dim gp As New GPUtilities()
            For i As Integer = 0 To m_main.Map.LayerCount - 1
                gp.RemoveInternalLayer(m_main.Map.Layer(i).Name)
                gp.AddInternalLayer(m_main.Map.Layer(i))
            Next
        End Sub

        ''' <summary>The values handed to Validate and Execute: a copy of each parameter, with its own value.</summary>
        Public Shared Function NewValues(tool As IGPFunction) As IArray
            Dim values As New ArrayClass()
            Dim info As IArray = tool.ParameterInfo
            For i As Integer = 0 To If(info Is Nothing, 0, info.Count) - 1
                Dim p = CType(info.Element(i), IGPParameter)
                Dim copy As New GPParameter() With {.Name = p.Name, .DisplayName = p.DisplayName, .DataType = p.DataType, .Value = CopyOf(p.Value),
                    .Direction = p.Direction, .ParameterType = p.ParameterType, .Domain = p.Domain, .Enabled = p.Enabled}
                If TypeOf p Is GPParameter Then copy.Dependencies.AddRange(CType(p, GPParameter).Dependencies)
                values.Add(copy)
            Next
            Return values
        End Function
        Private Shared Function CopyOf(v As IGPValue) As IGPValue
            Return If(TypeOf v Is IClone, CType(CType(v, IClone).Clone(), IGPValue), v)
        End Function

        ''' <summary>Gives a parameter the value of a text; an error message when the text is no value of its type.</summary>
        Public Shared Function SetValue(p As IGPParameterEdit, text As String) As IGPMessage
            Dim msg As IGPMessage = New GPMessage()
            If p.Value IsNot Nothing AndAlso p.Value.GetAsText() = text Then Return msg
            Dim v As IGPValue = If(p.DataType Is Nothing, Nothing, p.DataType.CreateValue(text))
            If v Is Nothing Then
                v = CopyOf(p.Value)
                If v IsNot Nothing Then msg = v.SetAsText(text)
                If msg.IsError() Then v.Empty() : msg.Description = p.DisplayName & ": " & msg.Description
            End If
            p.Value = v
            p.Altered = True
            Return msg
        End Function

        ''' <summary>Runs a tool as ArcMap does: IsLicensed, then Validate, then Execute. True when no error.</summary>
        Public Shared Function Run(tool As IGPFunction, values As IArray, messages As IGPMessages) As Boolean
            If Not tool.IsLicensed() Then
                messages.AddError(824, tool.Name & ": the tool is not licensed.")
                Return False
            End If
            Dim env As New GPEnvironmentManager()
            Try
                Dim validation As IGPMessages = tool.Validate(values, True, env)
                For i As Integer = 0 To validation.Count - 1
                    If validation.GetMessage(i).Description <> "" OrElse validation.GetMessage(i).IsError() Then messages.Add(validation.GetMessage(i))
                Next
                If HasError(messages) Then Return False
                ' The cancel tracker given to Execute here is new and never cancelled, so a tool
                ' that checks it always runs to its end; in ArcMap the user can cancel a running
                ' tool from its progress dialog.
                tool.Execute(values, New CancelTracker(), env, messages)
            Catch ex As Exception
                messages.AddError(0, ex.Message)
            End Try
            Return Not HasError(messages)
        End Function
        Public Shared Function HasError(messages As IGPMessages) As Boolean
            Return Enumerable.Range(0, messages.Count).Any(Function(i) messages.GetMessage(i).IsError() OrElse messages.GetMessage(i).IsAbort())
        End Function
        ''' <summary>The messages as lines; errors begin with "ERROR ", warnings with "WARNING ".</summary>
        Public Shared Function Lines(messages As IGPMessages) As List(Of String)
            Return Enumerable.Range(0, messages.Count).Select(Function(i) messages.GetMessage(i)).Select(
                Function(m) If(m.IsError() OrElse m.IsAbort(), "ERROR ", If(m.IsWarning(), "WARNING ", "")) & m.Description).ToList()
        End Function

        ''' <summary>Runs `ToolName value1 value2 ...`: values by position, "#" for an empty one.</summary>
        Public Function RunCommand(words As IList(Of String), messages As IGPMessages) As Boolean
            Dim tool As IGPFunction = If(words.Count = 0, Nothing, Find(words(0)))
            If tool Is Nothing Then
                messages.AddError(0, If(words.Count = 0, "", words(0)) & ": no such tool.")
                Return False
            End If
            HandLayers()
            Dim values As IArray = NewValues(tool)
            If words.Count - 1 > values.Count Then
                messages.AddError(0, tool.Name & " takes " & values.Count & " values.")
                Return False
            End If
            For i As Integer = 1 To words.Count - 1
                Dim msg = SetValue(CType(values.Element(i - 1), IGPParameterEdit), If(words(i) = "#", "", words(i)))
                If msg.IsError() Then messages.Add(msg)
            Next
            Return Run(tool, values, messages) AndAlso Not HasError(messages)
        End Function
        Public Function RunCommandLine(line As String, messages As IGPMessages) As Boolean
            Return RunCommand(SplitWords(line), messages)
        End Function
        ''' <summary>The words of a line; a double-quoted word may hold spaces.</summary>
        Public Shared Function SplitWords(line As String) As List(Of String)
            Return Text.RegularExpressions.Regex.Matches(If(line, ""), """([^""]*)""|(\S+)").Cast(Of Text.RegularExpressions.Match)().Select(
                Function(m) If(m.Groups(1).Success, m.Groups(1).Value, m.Groups(2).Value)).ToList()
        End Function

        ''' <summary>
        ''' `ArcMap.exe [data files...] --run ToolName values...`: adds the data files to the map,
        ''' runs the tool without showing the main window and prints its messages; 0 when no error, else 1.
        ''' </summary>
        Public Shared Function RunProcess(args As String()) As Integer
            Dim k As Integer = System.Array.IndexOf(args, "--run")
            Using main As New MainForm()
                For Each a As String In args.Take(k)
                    main.AddData(a, True)
                Next
                Dim messages As New GPMessages()
                main.Toolbox.RunCommand(args.Skip(k + 1).ToList(), messages)
                For Each line As String In Lines(messages)
                    Console.WriteLine(line)
                Next
                Return If(HasError(messages), 1, 0)
            End Using
        End Function

        ''' <summary>The Toolbox menu: one item per tool, then the command line.</summary>
        Public Function Menu() As ToolStripMenuItem
            Dim result As New ToolStripMenuItem("Toolbox") With {.Name = "Toolbox"}
            For Each tool As IGPFunction In Tools
                Dim name As String = tool.Name
                Dim item As New ToolStripMenuItem(tool.DisplayName) With {.Name = tool.GetType().Name}
                AddHandler item.Click, Sub()
                                           HandLayers()
                                           Using dlg As New ToolDialog(Find(name))
                                               dlg.ShowDialog(m_main)
                                           End Using
                                       End Sub
                result.DropDownItems.Add(item)
            Next
            result.DropDownItems.Add(New ToolStripSeparator())
            result.DropDownItems.Add("Command Line...", Nothing, Sub()
                                                                     Using f As New CommandLineForm(Me)
                                                                         f.ShowDialog(m_main)
                                                                     End Using
                                                                 End Sub)
            Return result
        End Function
    End Class

    ''' <summary>
    ''' A tool's dialog: a row per parameter (a drop-down for coded values, a check box for a
    ''' Boolean, else a text box, with "..." for data), its message below it; Validate runs as values
    ''' change; OK runs the tool and shows the messages.
    ''' </summary>
    Public Class ToolDialog
        Inherits Form
        Public ReadOnly Tool As IGPFunction
        Public ReadOnly Values As IArray
        Public ReadOnly Inputs As New List(Of Control)
        Public ReadOnly MessageLabels As New List(Of Label)
        Public ReadOnly Results As New TextBox() With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Bottom, .Height = 120}
        Public ReadOnly OkButton As New Button() With {.Text = "OK"}
        Private ReadOnly m_env As New GPEnvironmentManager()
        Private m_updating, m_submitted As Boolean

        Public Sub New(tool As IGPFunction)
            Me.Tool = tool
            Values = Toolbox.NewValues(tool)
            Text = tool.DisplayName
            Width = 600 : Height = 500
            Dim table As New TableLayoutPanel() With {.Dock = DockStyle.Fill, .ColumnCount = 3, .AutoScroll = True}
            table.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            table.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            For i As Integer = 0 To Values.Count - 1
                Dim index As Integer = i
                Dim p = CType(Values.Element(i), IGPParameter)
                Dim current As String = If(p.Value Is Nothing, "", p.Value.GetAsText())
                Dim ctl As Control
                Dim coded = TryCast(p.Domain, IGPCodedValueDomain)
                If coded IsNot Nothing Then
                    Dim combo As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}
                    For k As Integer = 0 To coded.CodeCount - 1
                        combo.Items.Add(coded.Value(k).GetAsText())
                    Next
                    combo.SelectedItem = current
                    AddHandler combo.SelectedIndexChanged, Sub() Changed(index)
                    ctl = combo
                ElseIf TypeOf p.Value Is IGPBoolean Then
                    Dim check As New CheckBox() With {.Checked = CType(p.Value, IGPBoolean).Value}
                    AddHandler check.CheckedChanged, Sub() Changed(index)
                    ctl = check
                Else
                    ctl = New TextBox() With {.Text = current}
                    AddHandler ctl.Leave, Sub() Changed(index)
                    If IsData(p.DataType) Then
                        Dim browse As New Button() With {.Text = "...", .Width = 30}
                        AddHandler browse.Click, Sub() BrowseFor(index)
                        table.Controls.Add(browse, 2, 2 * i)
                    End If
                End If
                ctl.Dock = DockStyle.Fill
                Dim msg As New Label() With {.AutoSize = True}
                table.Controls.Add(New Label() With {.Text = p.DisplayName, .AutoSize = True}, 0, 2 * i)
                table.Controls.Add(ctl, 1, 2 * i)
                table.Controls.Add(msg, 1, 2 * i + 1)
                table.SetColumnSpan(msg, 2)
                Inputs.Add(ctl)
                MessageLabels.Add(msg)
            Next
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 35}
            Dim closeButton As New Button() With {.Text = "Close", .DialogResult = DialogResult.Cancel}
            buttons.Controls.Add(closeButton)
            buttons.Controls.Add(OkButton)
            AddHandler OkButton.Click, Sub() RunTool()
            CancelButton = closeButton
            Controls.Add(table)
            Controls.Add(Results)
            Controls.Add(buttons)
        End Sub

        Private Shared Function IsData(dt As IGPDataType) As Boolean
            Return TypeOf dt Is GPLayerTypeBase OrElse (dt IsNot Nothing AndAlso dt.GetType().Name.StartsWith("DE"))
        End Function

        ''' <summary>Takes a control's text into its parameter's value; the message when it is no value.</summary>
        Private Function TakeValue(i As Integer) As IGPMessage
            Dim text As String = If(TypeOf Inputs(i) Is CheckBox, If(CType(Inputs(i), CheckBox).Checked, "true", "false"), Inputs(i).Text)
            Return Toolbox.SetValue(CType(Values.Element(i), IGPParameterEdit), text)
        End Function

        Private Sub Changed(i As Integer)
            If m_updating Then Return
            Dim msg As IGPMessage = TakeValue(i)
            ValidateValues()
            If msg.IsError() Then MessageLabels(i).Text = msg.Description : MessageLabels(i).ForeColor = Color.Red
        End Sub

        ''' <summary>Runs Validate and shows each altered parameter's message; a text box shows its value's text.</summary>
        Public Sub ValidateValues()
            Dim messages As IGPMessages
            Try
                messages = Tool.Validate(Values, True, m_env)
            Catch ex As Exception
                messages = New GPMessages()
                messages.AddError(0, ex.Message)
            End Try
            m_updating = True
            For i As Integer = 0 To Values.Count - 1
                Dim p = CType(Values.Element(i), IGPParameter)
                Dim m As IGPMessage = If(messages IsNot Nothing AndAlso i < messages.Count AndAlso (p.Altered OrElse m_submitted), messages.GetMessage(i), New GPMessage())
                MessageLabels(i).Text = m.Description
                MessageLabels(i).ForeColor = If(m.IsError(), Color.Red, If(m.IsWarning(), Color.DarkOrange, SystemColors.ControlText))
                If TypeOf Inputs(i) Is TextBox AndAlso p.Value IsNot Nothing AndAlso Not Inputs(i).Focused Then Inputs(i).Text = p.Value.GetAsText()
            Next
            m_updating = False
        End Sub

        Private Sub BrowseFor(i As Integer)
            Dim p = CType(Values.Element(i), IGPParameter)
            Dim path As String = Nothing
            If p.DataType.GetType().Name.Contains("Tin") Then
                Using dlg As New FolderBrowserDialog()
                    If dlg.ShowDialog(Me) = DialogResult.OK Then path = dlg.SelectedPath
                End Using
            Else
                Using dlg As FileDialog = If(p.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput, New SaveFileDialog() With {.OverwritePrompt = False}, CType(New OpenFileDialog(), FileDialog))
                    If dlg.ShowDialog(Me) = DialogResult.OK Then path = dlg.FileName
                End Using
            End If
            If path Is Nothing Then Return
            Inputs(i).Text = path
            Changed(i)
        End Sub

        Private Sub RunTool()
            Dim messages As New GPMessages()
            For i As Integer = 0 To Values.Count - 1
                Dim msg As IGPMessage = TakeValue(i)
                If msg.IsError() Then messages.Add(msg)
            Next
            m_submitted = True
            ValidateValues()
            Toolbox.Run(Tool, Values, messages)
            Results.Text = String.Join(vbCrLf, Toolbox.Lines(messages))
        End Sub
    End Class

    ''' <summary>The command line window: `ToolName value1 value2 ...`, Run, and the messages.</summary>
    Public Class CommandLineForm
        Inherits Form
        Public ReadOnly Line As New TextBox() With {.Dock = DockStyle.Fill}
        Public ReadOnly RunButton As New Button() With {.Text = "Run", .Dock = DockStyle.Right}
        Public ReadOnly Output As New TextBox() With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill}

        Public Sub New(box As Toolbox)
            Text = "Command Line"
            Width = 700 : Height = 400
            Dim top As New Panel() With {.Dock = DockStyle.Top, .Height = Line.PreferredHeight + 4}
            top.Controls.Add(Line)
            top.Controls.Add(RunButton)
            Controls.Add(Output)
            Controls.Add(top)
            AcceptButton = RunButton
            AddHandler RunButton.Click, Sub()
                                            Dim messages As New GPMessages()
                                            box.RunCommandLine(Line.Text, messages)
                                            Output.AppendText("> " & Line.Text & vbCrLf & String.Join(vbCrLf, Toolbox.Lines(messages)) & vbCrLf)
                                        End Sub
        End Sub
    End Class
End Namespace
