Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Writes the points of one or more surface profiles to a comma separated text file: one line per
''' profile point with the profile name, the station, the map X and Y of the station on pPolyline,
''' and the height (left empty where the surface has no data). The caller fills either cmbSurface
''' (one profile) or lbSurfaces (several can be chosen); the dialog shows the one that was filled.
''' </summary>
Public Class frmETS_SaveData

    ' The profile window; its cControl.ColProfiles supplies the profiles by name
    Private cfMain As frmETS_Profile
    ' The line the profiles were sampled along
    Public pPolyline As ESRI.ArcGIS.Geometry.IPolyline

    Private Const NoData As Double = -1000000000.0

    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        cfMain = mainForm
    End Sub

    ''' <summary>
    ''' The list is shown when the caller filled it, otherwise the combo. The first entry is
    ''' preselected.
    ''' </summary>
    Private Sub frmETS_SaveData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim bList As Boolean = (lbSurfaces.Items.Count > 0)
            lbSurfaces.Visible = bList
            cmbSurface.Visible = Not bList
            If bList Then
                lblSurface.Text = "Profiles to export:"
                lbSurfaces.SelectedIndex = 0
            ElseIf cmbSurface.Items.Count > 0 Then
                cmbSurface.SelectedIndex = 0
            End If
            SetExportEnabledState()
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".Load", False)
        End Try
    End Sub

    Private Sub Selection_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSurface.SelectedIndexChanged, lbSurfaces.SelectedIndexChanged
        SetExportEnabledState()
    End Sub

    Private Sub SetExportEnabledState()
        cmdExport.Enabled = (SelectedProfiles.Count > 0)
    End Sub

    ''' <summary>
    ''' The names chosen in whichever control is shown.
    ''' </summary>
    Private Function SelectedProfiles() As List(Of String)
        Dim names As New List(Of String)
        If lbSurfaces.Visible Then
            For Each item As Object In lbSurfaces.SelectedItems
                names.Add(item.ToString)
            Next
        ElseIf cmbSurface.Text <> String.Empty Then
            names.Add(cmbSurface.Text)
        End If
        Return names
    End Function

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        Try
            If FileSaveDialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            Dim iCount As Integer
            Using writer As New System.IO.StreamWriter(FileSaveDialog.FileName)
                iCount = WriteProfiles(writer, SelectedProfiles())
            End Using
            MsgBox(iCount.ToString & " profile points exported to: " & FileSaveDialog.FileName, MsgBoxStyle.OkOnly)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox("The profile data could not be exported: " & ex.Message, MsgBoxStyle.OkOnly)
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmdExport_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the header and one line per profile point, and returns the number of points written.
    ''' Numbers use the invariant culture, so the decimal mark is always a point and never clashes
    ''' with the comma separator.
    ''' </summary>
    Private Function WriteProfiles(ByVal writer As System.IO.StreamWriter, ByVal names As List(Of String)) As Integer
        Dim inv As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        Dim pPoint As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.Point
        Dim iCount As Integer = 0

        writer.WriteLine("Profile,Station,X,Y,Z")
        For Each sName As String In names
            Dim pProfile As ZalsaZo.Profile = TryCast(cfMain.cControl.ColProfiles.Item(sName), ZalsaZo.Profile)
            If pProfile Is Nothing Then Continue For
            For Each ppItem As ZalsaZo.profPoint In pProfile.pointList
                ' Stations are distances along the line; past either end the end point is used.
                pPolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, ppItem.Station, False, pPoint)
                Dim sHeight As String = String.Empty
                If ppItem.Height <> NoData Then sHeight = ppItem.Height.ToString(inv)
                writer.WriteLine(QuoteName(sName) & "," & ppItem.Station.ToString(inv) & "," & _
                                 pPoint.X.ToString(inv) & "," & pPoint.Y.ToString(inv) & "," & sHeight)
                iCount += 1
            Next
        Next
        Return iCount
    End Function

    ''' <summary>
    ''' Names holding a comma or a quote are quoted, with inner quotes doubled.
    ''' </summary>
    Private Function QuoteName(ByVal sName As String) As String
        If sName.Contains(",") Or sName.Contains("""") Then
            Return """" & sName.Replace("""", """""") & """"
        End If
        Return sName
    End Function

End Class
End Namespace
