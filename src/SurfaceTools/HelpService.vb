Imports System.IO

Namespace SurfaceTools
''' <summary>
''' Opens the extension's help file at a topic for the wizards and tools.
''' </summary>
Module HelpService

    ''' <summary>
    ''' The help file's name in the extension's folder.
    ''' </summary>
    Private Const HELP_FILE_NAME As String = "FenlaNia.chm"

    ''' <summary>
    ''' The help file in the extension's folder.
    ''' </summary>
    Public Function ET_HelpFilePath() As String
        Return Path.Combine(My.Application.Info.DirectoryPath, HELP_FILE_NAME)
    End Function

    ''' <summary>
    ''' Opens the help file at topic (a topic name or id, given as text). hWnd is the caller's
    ''' window and is not needed here. A missing help file is reported; an error is logged.
    ''' </summary>
    Public Sub ET_ShowHelp(ByVal hWnd As Integer, ByVal topic As Object)
        Dim sHelpFile As String = ET_HelpFilePath()
        Try
            If Not File.Exists(sHelpFile) Then
                MessageBox.Show("The help file was not found: " & sHelpFile, "Help", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim sTopic As String = If(topic Is Nothing, String.Empty, topic.ToString())
            If sTopic = String.Empty Then
                Help.ShowHelp(Nothing, sHelpFile)
            Else
                Help.ShowHelp(Nothing, sHelpFile, HelpNavigator.Topic, sTopic)
            End If
        Catch ex As Exception
            LogModule.ET_WriteLogEntry(ex.Message & GeoUtilities.ET_GetVerString(), "ET_ShowHelp", False)
        End Try
    End Sub

End Module
End Namespace
