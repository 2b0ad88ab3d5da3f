Imports FenlaNia
Imports SurfaceTools

''' <summary>Runs a command's modal dialog: acts on it once it shows, then closes it.</summary>
Friend Module Dialogs
    ''' <summary>Message boxes seen (and closed) while a dialog ran.</summary>
    Public MessagesSeen As Integer

    ''' <summary>
    ''' Starts two 50 ms timers before calling run, so their ticks fire from the message loop of the
    ''' modal dialog that run opens. The first timer hands the first visible T to act once and then
    ''' closes it, which lets run return. The second timer closes any message box in the meantime
    ''' and counts it in MessagesSeen. An exception from act is held and rethrown after run returns,
    ''' wrapped with T's name. If T never shows, the test fails.
    ''' </summary>
    Public Sub WhenShown(Of T As Form)(run As Action, act As Action(Of T))
        ' seen and failure are set inside tick handlers and read only after run returns, so a
        ' failure in act is thrown from WhenShown itself rather than inside the dialog's loop.
        Dim seen As Boolean, failure As Exception = Nothing
        Dim timer As New Timer() With {.Interval = 50}
        Dim closer As New Timer() With {.Interval = 50}
        ' The counter is reset on each call, so act only sees boxes from this dialog. The settings
        ' test relies on this when it expects exactly 1 after a rejected zero.
        MessagesSeen = 0
        AddHandler closer.Tick, Sub()
                                    ' Message boxes are recognised by their type name containing
                                    ' "MessageBox". ToList copies the matches first, because
                                    ' closing a box changes Application.OpenForms during the loop.
                                    For Each box As Form In Application.OpenForms.OfType(Of Form)().Where(Function(x) x.Visible AndAlso x.GetType().Name.Contains("MessageBox")).ToList()
                                        MessagesSeen += 1
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        AddHandler timer.Tick, Sub()
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   ' The timer is stopped before act runs. If act shows a message
                                   ' box, the box runs its own loop and the timer would keep
                                   ' ticking, handing the same form to act a second time.
                                   timer.Stop()
                                   seen = True
                                   Try
                                       act(f)
                                   Catch ex As Exception
                                       failure = ex
                                   End Try
                                   ' The form is closed only if act left it open. OK with a valid
                                   ' value closes the form itself, but after the rejected zero the
                                   ' form stays visible and is closed here, which ends run.
                                   If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                               End Sub
        timer.Start()
        run()
        ' Stopping the timer again covers the case where T never appeared and run returned on its
        ' own; seen then stays False and the assertion below fails.
        timer.Stop()
        closer.Stop()
        If failure IsNot Nothing Then Throw New Exception("in " & GetType(T).Name, failure)
        Assert.True(seen, GetType(T).Name & " was not shown")
    End Sub

    ''' <summary>Runs an action, closing each message box it shows; returns their captions.</summary>
    Public Function Boxes(run As Action) As List(Of String)
        ' Works like the closer in WhenShown, but records each caption instead of counting. The
        ' Finally block stops the timer even when run throws, so it does not go on closing boxes
        ' afterwards.
        Dim captions As New List(Of String)
        Dim closer As New Timer() With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each box As Form In Application.OpenForms.OfType(Of Form)().Where(Function(x) x.Visible AndAlso x.GetType().Name.Contains("MessageBox")).ToList()
                                        captions.Add(box.Text)
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            run()
        Finally
            closer.Stop()
        End Try
        Return captions
    End Function

    ''' <summary>
    ''' Returns a deferred action, so WhenShown can start its timers before the command's dialog
    ''' blocks the thread.
    ''' </summary>
    Public Function Click(Of TCommand)(main As ArcMap.MainForm) As Action
        Return Sub() main.Run(main.CommandOf(GetType(TCommand)))
    End Function
End Module

Public Class StartTests
    <Fact>
    Public Sub StartShowsToolbarAndCommandsMenu()
        Using main As New ArcMap.MainForm()
            ' The toolbar is found by its name; Single fails if there is none or more than one.
            Dim bar = main.Controls.OfType(Of ToolStrip)().Single(Function(s) s.Name = "FenlaNiaToolbar3")
            ' The only item whose class is in the extension is the settings command.
            Assert.Equal({"ETSSettings"}, bar.Items.OfType(Of ToolStripButton)().Select(Function(b) b.Name).ToArray())
            Dim menu = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = "Commands")
            ' The Commands menu holds groups, and the command items sit one level below them, so
            ' the items are flattened across all groups.
            Dim names = menu.DropDownItems.OfType(Of ToolStripMenuItem)().SelectMany(Function(g) g.DropDownItems.OfType(Of ToolStripMenuItem)()).Select(Function(i) i.Name).ToList()
            Assert.Contains("ETSAbout", names)
            Assert.Contains("ETSLog", names)
            Assert.Contains("ETSSettings", names)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsNoSerialWithoutLicence()
        Using main As New ArcMap.MainForm()
            WhenShown(Of AboutForm)(Click(Of ETSAbout)(main),
                Sub(f)
                    Assert.Equal("", f.RegisterNoticeLabel.Text)
                    Assert.Equal("", f.LicensedLabel.Text)
                End Sub)
            ' With empty name and key the licence check is false, matching the blank labels above.
            Assert.False(AppGlobals.GenerationForm.IsLicensed("", ""))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsOkSavesValuesAndRejectsBadNumbers()
        Using main As New ArcMap.MainForm()
            WhenShown(Of SettingsForm)(Click(Of ETSSettings)(main),
                Sub(f)
                    f.txtSampleDistance.Text = "12.5"
                    f.OkButton.PerformClick()
                End Sub)
            ' OK writes to My.Settings at once, so the new value is readable as soon as the dialog
            ' closes.
            Assert.Equal(12.5, My.Settings.SampleDistance)
            ' A distance of zero is refused and the stored value stays.
            WhenShown(Of SettingsForm)(Click(Of ETSSettings)(main),
                Sub(f)
                    f.txtSampleDistance.Text = "0"
                    f.OkButton.PerformClick()
                    ' Exactly one box, closed by the closer in WhenShown, shows the zero was
                    ' refused; the form staying visible shows nothing was saved.
                    Assert.Equal(1, MessagesSeen)
                    Assert.True(f.Visible)
                End Sub)
            Assert.Equal(12.5, My.Settings.SampleDistance)
            ' Cancel keeps what is stored.
            WhenShown(Of SettingsForm)(Click(Of ETSSettings)(main),
                Sub(f)
                    f.txtSampleDistance.Text = "30"
                    f.CancelBtn.PerformClick()
                End Sub)
            Assert.Equal(12.5, My.Settings.SampleDistance)
        End Using
    End Sub

    <Fact>
    Public Sub LogDialogShowsWhatLogModuleWrote()
        ' A GUID makes the entry unique, so text left by earlier runs cannot satisfy the Contains
        ' check.
        Dim entry As String = "entry " & Guid.NewGuid().ToString()
        LogModule.ET_WriteLogEntry(entry, "LogTest", False)
        Using main As New ArcMap.MainForm()
            WhenShown(Of LogDialog)(Click(Of ETSLog)(main),
                Sub(f)
                    Assert.Contains(entry, f.txtLog.Text)
                    ' Clear empties the log file down to its header lines.
                    f.ClearButton.PerformClick()
                    Assert.DoesNotContain(entry, f.txtLog.Text)
                End Sub)
            ' Reopening the dialog re-reads the log, showing that Clear changed the file and not
            ' only the text box.
            WhenShown(Of LogDialog)(Click(Of ETSLog)(main),
                Sub(f) Assert.DoesNotContain(entry, f.txtLog.Text))
        End Using
    End Sub
End Class

Public Class CommandsTests
    <Fact>
    Public Sub EveryRegisteredCommandOpensWithoutError()
        Dim failures As New List(Of String)
        ' Exceptions routed to Application.ThreadException never reach the Try around OnClick, so
        ' they are collected here as well.
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(s, e) failures.Add("dialog: " & e.Exception.ToString())
        AddHandler Application.ThreadException, handler
        ' A default http handler is registered first, as a desktop would have.
        TestData.RegisterBrowser()
        Try
            Using main As New ArcMap.MainForm()
                main.AddData(TestData.Grid())
                ' Every 100 ms, each visible modal form other than main is closed, so any OnClick
                ' that opens a dialog returns and the loop moves to the next command.
                Dim closer As New Timer() With {.Interval = 100}
                AddHandler closer.Tick, Sub()
                                            For Each f As Form In Application.OpenForms.OfType(Of Form)().Where(Function(x) x IsNot main AndAlso x.Visible AndAlso x.Modal).ToList()
                                                f.Close()
                                            Next
                                        End Sub
                closer.Start()
                For Each t As Type In main.Ext.Registered("MxCommands")
                    Try
                        Dim cmd = main.CommandOf(t)
                        ' The string is not used; reading Enabled, Checked and Caption runs their
                        ' getters, so an exception from any of them is recorded like one from
                        ' OnClick.
                        Dim state = cmd.Enabled.ToString() & cmd.Checked.ToString() & cmd.Caption
                        cmd.OnClick()
                    Catch ex As Exception
                        failures.Add(t.Name & ": " & ex.ToString())
                    End Try
                Next
                closer.Stop()
                ' Forms still open after the loop, modal or not, are closed before main is
                ' disposed.
                For Each f As Form In Application.OpenForms.OfType(Of Form)().Where(Function(x) x IsNot main).ToList()
                    f.Close()
                Next
            End Using
        Finally
            ' Removing the handler in Finally keeps later tests' exceptions out of this list.
            RemoveHandler Application.ThreadException, handler
        End Try
        Assert.True(failures.Count = 0, String.Join(vbLf & vbLf, failures))
    End Sub
End Class

Friend Module TestData
    ''' <summary>Registers a default web browser (a script that notes its argument), as a desktop has one.</summary>
    Public Function RegisterBrowser() As String
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "fenlania_browser")
        IO.Directory.CreateDirectory(dir)
        Dim browser As String = IO.Path.Combine(dir, "browser.exe")
        ' The shell script writes its arguments to browser.txt beside it; that path is returned so
        ' a test can read what was opened.
        IO.File.WriteAllText(browser, "#!/bin/sh" & vbLf & "echo ""$@"" > """ & browser & ".txt""" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & browser).WaitForExit()
        ' Sets the default value of http\Shell\Open\Command to the quoted script path followed by
        ' "%1".
        Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("http\Shell\Open\Command").SetValue("", """" & browser & """ ""%1""")
        Return browser & ".txt"
    End Function
    ''' <summary>A small ASCII grid: a tilted plane with a hill, 20 by 20 cells of 10 units.</summary>
    Public Function Grid() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "fenlania_test_dem.asc")
        ' The ASCII grid header gives 20 x 20 cells of 10 with the lower-left corner at (1000,
        ' 2000), so the grid spans x 1000 to 1200 and y 2000 to 2200.
        Dim sb As New Text.StringBuilder("ncols 20" & vbLf & "nrows 20" & vbLf & "xllcorner 1000" & vbLf & "yllcorner 2000" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf)
        For r As Integer = 0 To 19
            For c As Integer = 0 To 19
                ' The height rises 2 per column and adds a hill of 30 centred on row 10, column
                ' 10. For example, r = c = 10 gives 100 + 20 + 30 = 150, and r = c = 0 gives about
                ' 100 because exp(-10) is tiny. The invariant culture keeps the decimal point
                ' whatever the locale.
                sb.Append((100 + c * 2 + 30 * Math.Exp(-((r - 10) ^ 2 + (c - 10) ^ 2) / 20.0)).ToString(Globalization.CultureInfo.InvariantCulture)).Append(" "c)
            Next
            sb.Append(vbLf)
        Next
        IO.File.WriteAllText(path, sb.ToString())
        Return path
    End Function
End Module
