Imports System.Drawing.Drawing2D
Imports SurfaceTools

Namespace FenlaNia.ZalsaZo
    ''' <summary>
    ''' The rest of chartControl: the legend image of a chart item, shown under its row in the
    ''' profile window's layer list.
    ''' </summary>
    Partial Class chartControl

        ''' <summary>
        ''' Size of a legend image: the size a layerDef is made for.
        ''' </summary>
        Private Const LEGEND_WIDTH As Integer = 80
        Private Const LEGEND_HEIGHT As Integer = 20

        ''' <summary>
        ''' Draws the legend image of the item named prName with its current symbology. A surface
        ''' profile shows a small filled terrain outline in its fill and line; a point set shows
        ''' the swatches of its graph definitions side by side (its marker when it has none); an
        ''' intersection set shows its line with its marker. An item without symbology gives a
        ''' blank image; an error gives Nothing.
        ''' </summary>
        Public Function createProfileImage(ByVal prName As String) As Bitmap
            Try
                Dim bmImage As New Bitmap(LEGEND_WIDTH, LEGEND_HEIGHT)
                If Not m_SymbologyCol.Contains(prName) Then Return bmImage
                Dim symb As profileSymbology = CType(m_SymbologyCol.Item(prName), profileSymbology)
                Dim prObject As Object = Nothing
                If m_ProfilesCol.Contains(prName) Then prObject = m_ProfilesCol.Item(prName)
                Dim midY As Integer = LEGEND_HEIGHT \ 2

                Using g As Graphics = Graphics.FromImage(bmImage)
                    g.SmoothingMode = SmoothingMode.AntiAlias
                    Dim ptObject As pPoint = TryCast(prObject, pPoint)
                    If ptObject IsNot Nothing AndAlso ptObject.definitionList IsNot Nothing AndAlso ptObject.definitionList.Count > 0 Then
                        Dim x As Integer = 0
                        For Each gDef As graphDefinition In ptObject.definitionList
                            If x >= LEGEND_WIDTH Then Exit For
                            If gDef.pImage IsNot Nothing Then
                                g.DrawImage(gDef.pImage, x, 0)
                                x += gDef.pImage.Width
                            End If
                        Next
                    ElseIf TypeOf prObject Is Profile Then
                        ' Terrain outline: the fill closes it along the bottom edge, the line is
                        ' drawn along the top only.
                        Dim top() As PointF = {New PointF(0, 13), New PointF(16, 7), New PointF(30, 11), _
                                               New PointF(46, 3), New PointF(62, 9), New PointF(LEGEND_WIDTH - 1, 5)}
                        Using area As New GraphicsPath
                            area.AddLines(top)
                            area.AddLine(LEGEND_WIDTH - 1, LEGEND_HEIGHT - 1, 0, LEGEND_HEIGHT - 1)
                            area.CloseFigure()
                            If symb.fill IsNot Nothing Then symb.fill.Draw(g, area)
                        End Using
                        If symb.line IsNot Nothing Then symb.line.Draw(g, top)
                    Else
                        If symb.line IsNot Nothing Then symb.line.Draw(g, New PointF() {New PointF(0, midY), New PointF(LEGEND_WIDTH - 1, midY)})
                        If symb.symbol IsNot Nothing Then symb.symbol.Draw(g, New Point(LEGEND_WIDTH \ 2, midY))
                    End If
                End Using
                Return bmImage

            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":createProfileImage"
                LogModule.ET_WriteLogEntry(msg, compoment, False)
                Return Nothing
            End Try
        End Function

    End Class
End Namespace
