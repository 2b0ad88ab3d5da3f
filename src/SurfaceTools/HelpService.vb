Imports System.IO

Namespace SurfaceTools
''' <summary>
''' Opens the extension's help file for the wizards and tools.
''' </summary>
Module HelpService

    ''' <summary>
    ''' The help file's name in the extension's folder.
    ''' </summary>
    Private Const HELP_FILE_NAME As String = "FenlaNia.chm"

    ''' <summary>
    ''' The help file in the extension's folder (the folder of FenlaNia.dll).
    ''' </summary>
    Public Function ET_HelpFilePath() As String
        Return Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), HELP_FILE_NAME)
    End Function

    ''' <summary>
    ''' Opens the help file. topic (a topic name or id, given as text) and hWnd (the caller's
    ''' window) are not needed: no help viewer is at hand to jump to a topic, so the file is opened
    ''' as the desktop opens it, or else in the default web browser. A missing help file, or one
    ''' that nothing opens, is reported; an error is logged.
    ''' </summary>
    Public Sub ET_ShowHelp(ByVal hWnd As Integer, ByVal topic As Object)
        Dim sHelpFile As String = ET_HelpFilePath()
        Try
            If Not File.Exists(sHelpFile) Then
                MessageBox.Show("The help file was not found: " & sHelpFile, "Help", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                Process.Start(sHelpFile)
            Catch exShell As System.ComponentModel.Win32Exception
                ' No program is set to open the file: the browser registered for web pages opens it.
                Dim sBrowser As String = String.Empty
                Try
                    sBrowser = GeoUtilities.GetDefaultBrowser()
                Catch exBrowser As Exception
                End Try
                If sBrowser = String.Empty OrElse Not File.Exists(sBrowser) Then
                    MessageBox.Show("No program opens the help file: " & sHelpFile, "Help", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Process.Start(sBrowser, """" & sHelpFile & """")
            End Try
        Catch ex As Exception
            LogModule.ET_WriteLogEntry(ex.Message & GeoUtilities.ET_GetVerString(), "ET_ShowHelp", False)
        End Try
    End Sub

End Module
End Namespace
