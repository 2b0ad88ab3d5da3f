' Draws height profiles, point series, intersection intervals and line-of-sight results as stacked
' layers in a scalable chart along a station axis, with wheel zooming, value readout and label
' points. All geometry lives in the chartDetails object: configExtent and zoomAll fit scales and
' offsets to the data extent, ZoomPane rescales around a fixed pixel, and OnPaint recomputes
' margins and builds one matrix from scaleX, scaleY and the offsets that maps data to pixels for
' every layer. The profile, symbology and label collections share the same name keys, and the
' layer list sets the drawing order. initChart builds styles and axes, chartPane and the
' collections must be assigned before configChart, and addProfile, removeProfile and
' CalculateVisibility then change the data and repaint.
Imports System.Drawing.Drawing2D
Imports SurfaceTools

Namespace FenlaNia.ZalsaZo
    ''' <summary>
    ''' Holds no data of its own beyond references: the collections and the chart details come in
    ''' through the properties and are used as given, and every drawing or hit test derives its
    ''' pixel positions from the same chart details fields.
    ''' </summary>
    Public Class chartControl

#Region "Class Members"
        ''' <summary>
        ''' Outer pane covering the client area; its margins, set in configChart and again on each
        ''' paint, leave the inner plot pane whose pixel bounds are copied into m_ChartDet.
        ''' </summary>
        Private m_Chart As BasePane
        ''' <summary>
        ''' Shared chart geometry: data extents, chart base, scales in pixels per data unit, pixel
        ''' offsets and the inner pane's pixel bounds. OnPaint, identifyPoint and removeLabels all
        ''' build their data-to-pixel matrix from these values.
        ''' </summary>
        Private m_ChartDet As chartDetails

        Private m_xAxisPane As AxisX
        Private m_yAxisPane As AxisY


        ''' <summary>
        ''' Data items keyed by name; an item may be a Profile, a pPoint or a pInter, and the same
        ''' key selects its style in m_SymbologyCol and its labels in m_PolygonLabelCol.
        ''' </summary>
        Private m_ProfilesCol As Collection
        ''' <summary>
        ''' One profileSymbology per data item name; OnPaint casts every entry it reads to that
        ''' type.
        ''' </summary>
        Private m_SymbologyCol As Collection
        ''' <summary>
        ''' Per-profile lists of profPoint labels filled by AddLabelPointsAt; ClearLabelPoints
        ''' empties the lists but keeps their keys.
        ''' </summary>
        Private m_PolygonLabelCol As Collection
        ''' <summary>
        ''' Drawing order: OnPaint walks the list from the last entry to the first, so index 0 is
        ''' painted last and lies on top. addProfile inserts at 0, configChart appends at the end.
        ''' </summary>
        Private m_layers As List(Of layerDef)

        ''' <summary>
        ''' Sight-line runs produced by CalculateVisibility and drawn with m_VisSym above all
        ''' layers; while it is Nothing no runs are drawn.
        ''' </summary>
        Private m_VisCol As Collection
        ''' <summary>
        ''' Single style shared by all visibility runs, created by CalculateVisibility the first
        ''' time it is needed.
        ''' </summary>
        Private m_VisSym As profileSymbology

        Private m_ChartTitle As Title

        ''' <summary>
        ''' Height extent set by calculateExtent and widened by addProfile, configAnimationExtent
        ''' and CalculateVisibility; configExtent pads and rounds it into yMin and yMax.
        ''' </summary>
        Private m_minHeight As Single
        Private m_maxHeight As Single

        Private m_Tool As String

        ''' <summary>
        ''' Outline drawn around the plot pane after clipping has been reset.
        ''' </summary>
        Private m_lagChartLine As BaseLine
        ''' <summary>
        ''' Background of the plot pane, painted before the axes and layers.
        ''' </summary>
        Private m_chartFill As Fill

        ''' <summary>
        ''' Wheel step: one notch multiplies the scales by 1.1 or by 1 / 1.1, about 0.909.
        ''' </summary>
        Private m_Zoom As Single = 1.1F

        ''' <summary>
        ''' Limits on scaleX set by configExtent at 1000 times and 1/1000 of the fitted scale;
        ''' ZoomPane refuses any step whose new scaleX lies outside that range.
        ''' </summary>
        Private m_minZoomPx As Double
        Private m_maxZoomPx As Double

        Private m_oldPoint As Point
        Private m_newPoint As Point

        Private m_Profile As String

        ''' <summary>
        ''' Set by CalculateVisibility from the surface name; zero makes calculateEarthCurv return
        ''' no correction.
        ''' </summary>
        Private m_earthRadius As Double

        Private m_toolTip As ToolTip
#End Region

#Region "Public Class Properties"
        ''' <summary>
        ''' Ratio scaleY / scaleX, refreshed on paint and resize; when zScaleAuto is off ZoomPane
        ''' uses it to keep that ratio through every zoom.
        ''' </summary>
        Public zScale As Double
        ''' <summary>
        ''' Name of the profile read by identifyPoint; configChart sets it to the first profile and
        ''' removeProfile clears it when that profile is removed.
        ''' </summary>
        Public activeProfile As String

        ''' <summary>
        ''' Getters hand out the stored references, so a caller that edits the returned object or
        ''' collection edits what the control draws.
        ''' </summary>
        Public Property controlPane() As BasePane
            Get
                Return m_Chart
            End Get
            Set(ByVal Value As BasePane)
                m_Chart = Value

            End Set
        End Property

        Public Property chartPane() As chartDetails
            Get
                Return m_ChartDet
            End Get
            Set(ByVal Value As chartDetails)
                m_ChartDet = Value
            End Set
        End Property

        Public Property xAxis() As AxisX
            Get
                Return m_xAxisPane
            End Get
            Set(ByVal Value As AxisX)
                m_xAxisPane = Value
            End Set
        End Property

        Public Property yAxis() As AxisY
            Get
                Return m_yAxisPane
            End Get
            Set(ByVal Value As AxisY)
                m_yAxisPane = Value
            End Set
        End Property

        Public Property ColProfiles() As Collection
            Get
                Return m_ProfilesCol
            End Get
            Set(ByVal Value As Collection)
                m_ProfilesCol = Value
            End Set
        End Property

        Public Property ColSymbology() As Collection
            Get
                Return m_SymbologyCol
            End Get
            Set(ByVal Value As Collection)
                m_SymbologyCol = Value
            End Set
        End Property

        Public Property ColLabelPoints() As Collection
            Get
                Return m_PolygonLabelCol
            End Get
            Set(ByVal Value As Collection)
                m_PolygonLabelCol = Value
            End Set
        End Property

        Public Property colNames() As List(Of layerDef)
            Get
                Return m_layers
            End Get
            Set(ByVal Value As List(Of layerDef))
                m_layers = Value
            End Set
        End Property

        Public Property visCollection() As Collection
            Get
                Return m_VisCol
            End Get
            Set(ByVal Value As Collection)
                m_VisCol = Value
            End Set
        End Property

        Public Property visSymbology() As profileSymbology
            Get
                Return m_VisSym
            End Get
            Set(ByVal Value As profileSymbology)
                m_VisSym = Value
            End Set
        End Property

        Public Property ChartTitle() As Title
            Get
                Return m_ChartTitle
            End Get
            Set(ByVal Value As Title)
                m_ChartTitle = Value
            End Set
        End Property

        ''' <summary>
        ''' Read-only from outside: only code in this class changes the stored height extent.
        ''' </summary>
        Public ReadOnly Property minHeight() As Single
            Get
                Return m_minHeight
            End Get
        End Property

        Public ReadOnly Property maxHeight() As Single
            Get
                Return m_maxHeight
            End Get
        End Property

        Public Property Tool() As String
            Get
                Return m_Tool
            End Get
            Set(ByVal Value As String)
                m_Tool = Value
            End Set
        End Property

        Public Property chartLine() As BaseLine
            Get
                Return m_lagChartLine
            End Get
            Set(ByVal Value As BaseLine)
                m_lagChartLine = Value
            End Set
        End Property

        Public Property chartFill() As Fill
            Get
                Return m_chartFill
            End Get
            Set(ByVal Value As Fill)
                m_chartFill = Value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Paints the whole chart on each call: outer pane, margins from label sizes, a rescale
        ''' when the plot pane changed size, the pane fill, both axes, layers clipped to the pane,
        ''' visibility runs and finally the pane outline. Any exception ends the paint silently,
        ''' leaving whatever was drawn so far.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)

            Try


                ' The outer pane always spans the current client area, so the margins worked out
                ' below follow every resize.
                Dim rect As New RectangleF(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)

                m_Chart.Rect = rect
                m_Chart.Draw(e.Graphics)

                Dim format As String, pxWidth As Integer, pxHeight As Integer
                ' Measures the Y labels at both pane edges: the height at the top edge is (offsetY
                ' + paneHeight) / scaleY and at the bottom edge offsetY / scaleY, formatted with
                ' the axis decimals; the wider text sizes the left margin.
                format = "N" + m_yAxisPane.decimals.ToString
                Dim Val As String = ((m_ChartDet.offsetY + m_ChartDet.paneHeight) / m_ChartDet.scaleY).ToString(format)
                Dim size As SizeF = e.Graphics.MeasureString(Val, m_yAxisPane.axizFont)
                Val = (m_ChartDet.offsetY / m_ChartDet.scaleY).ToString(format)
                Dim ySize As SizeF = e.Graphics.MeasureString(Val, m_yAxisPane.axizFont)
                Dim TtickSize As Integer = CInt(Math.Max(size.Width, ySize.Width))
                pxHeight = Math.Max(m_yAxisPane.majorTickLength, m_yAxisPane.minorTickLength)
                ' Rounds up to the next multiple of ten, adding a full ten when already a
                ' multiple: label 37 px, tick 5 and 5 spare make 47, and (47 \ 10 + 1) * 10 = 50;
                ' a sum of exactly 50 would give 60.
                m_Chart.Margin.Left = ((TtickSize + pxHeight + 5) \ 10 + 1) * 10

                ' The bottom margin uses the text height of the largest station label, the longer
                ' X tick and 10 spare pixels, rounded the same way.
                Val = m_ChartDet.xMax.ToString("N0")
                size = e.Graphics.MeasureString(Val, m_xAxisPane.axizFont)
                pxHeight = Math.Max(m_xAxisPane.majorTickLength, m_xAxisPane.minorTickLength)
                m_Chart.Margin.Bottom = ((CInt(size.Height) + pxHeight + 10) \ 10 + 1) * 10

                ' Pane bounds follow from the margins just set; pxLeft and pxTop feed the matrix
                ' built below.
                m_ChartDet.pxLeft = CSng(m_Chart.Rect.Left + m_Chart.Margin.Left)
                m_ChartDet.pxTop = CSng(m_Chart.Rect.Top + m_Chart.Margin.Top)
                pxWidth = CInt(m_Chart.Rect.Width - m_Chart.Margin.Left - m_Chart.Margin.Right)
                pxHeight = CInt(m_Chart.Rect.Height - m_Chart.Margin.Top - m_Chart.Margin.Bottom)

                ' When the inner pane size changed, both scales are multiplied by the size ratios
                ' with the pane origin held fixed, so the same data range fills the new pane:
                ' widening from 600 to 660 px multiplies scaleX by 1.1.
                If pxWidth <> m_ChartDet.paneWidth Or pxHeight <> chartPane.paneHeight Then
                    Dim wRatio As Double = pxWidth / m_ChartDet.paneWidth
                    Dim hRatio As Double = pxHeight / m_ChartDet.paneHeight
                    ZoomPane(0, 0, wRatio, hRatio)
                End If

                ' Taken after any rescale so the ratio matches the scales used for this paint.
                zScale = m_ChartDet.scaleY / chartPane.scaleX
                ' Stored only after the comparison above, so the next paint compares against this
                ' size.
                m_ChartDet.paneWidth = CInt(m_Chart.Rect.Width - m_Chart.Margin.Left - m_Chart.Margin.Right)
                m_ChartDet.paneHeight = CInt(m_Chart.Rect.Height - m_Chart.Margin.Top - m_Chart.Margin.Bottom)

                m_ChartDet.pxRight = m_ChartDet.pxLeft + m_ChartDet.paneWidth
                m_ChartDet.pxBottom = m_ChartDet.pxTop + m_ChartDet.paneHeight

                ' The pane's middle, measured from its left and bottom edges as ZoomPane expects.
                m_ChartDet.midX = Math.Round(m_ChartDet.paneWidth / 2)
                m_ChartDet.midY = Math.Round(m_ChartDet.paneHeight / 2)


                ' Plot pane rectangle in pixels, used for the fill now and for the outline once
                ' clipping is reset.
                Dim r As New System.Drawing.RectangleF(CSng(m_ChartDet.pxLeft), CSng(m_ChartDet.pxTop), CSng(m_ChartDet.paneWidth), CSng(m_ChartDet.paneHeight))

                m_chartFill.Draw(e.Graphics, r)

                ' Maps data to pixels: x = station * scaleX + pxLeft + offsetX and y = pxTop +
                ' paneHeight + offsetY - height * scaleY, the minus turning heights upward. With
                ' pxTop 50, paneHeight 300, scaleY 2 and offsetY 200, height 100 lands on row 350
                ' and height 250 on row 50.
                Dim m As New Drawing2D.Matrix(m_ChartDet.scaleX, 0, 0, -m_ChartDet.scaleY, m_ChartDet.pxLeft + m_ChartDet.offsetX, m_ChartDet.pxTop + m_ChartDet.paneHeight + m_ChartDet.offsetY)

                m_xAxisPane.Draw(e.Graphics, chartPane)
                m_yAxisPane.Draw(e.Graphics, chartPane)

                ' Layers are clipped to the pane, one pixel in from its left edge, so data panned
                ' or zoomed outside it is not painted over the margins and axes.
                e.Graphics.SetClip(New RectangleF(CSng(m_ChartDet.pxLeft + 1), CSng(m_ChartDet.pxTop), CSng(m_ChartDet.paneWidth - 1), CSng(m_ChartDet.paneHeight)))
                Dim i As Integer
                ' Reverse order: the entry at index 0 is drawn last and ends on top. Each layer
                ' name must also be a key in m_ProfilesCol and m_SymbologyCol; a missing key
                ' raises an exception that ends the paint.
                For i = m_layers.Count - 1 To 0 Step -1
                    Dim prName As String = m_layers.Item(i).pName
                    ' The item's type picks the drawing path; an item of any other type is
                    ' skipped.
                    If TypeOf (m_ProfilesCol.Item(prName)) Is Profile Then
                        Dim pr As Profile = CType(m_ProfilesCol.Item(prName), Profile)
                        Dim symb As profileSymbology = CType(m_SymbologyCol.Item(prName), profileSymbology)
                        symb.DrawProfile(e.Graphics, pr.pointList, m, chartPane.chartBase, pr.Type)
                        ' Label points are drawn only when the profile's list is non-empty and its
                        ' style is visible, so the empty lists left by ClearLabelPoints draw
                        ' nothing.
                        If m_PolygonLabelCol.Contains(pr.Name) Then
                            Dim labelList As List(Of profPoint) = CType(m_PolygonLabelCol.Item(pr.Name), List(Of profPoint))
                            If labelList.Count > 0 AndAlso symb.visible Then
                                symb.symbol.DrawLabelPoints(e.Graphics, labelList, m, chartPane.chartBase, String.Empty)
                            End If
                        End If

                    ElseIf TypeOf (m_ProfilesCol.Item(prName)) Is pPoint Then
                        Dim ptObject As pPoint = CType(m_ProfilesCol.Item(prName), pPoint)
                        Dim ptSymb As profileSymbology = CType(m_SymbologyCol.Item(prName), profileSymbology)

                        ' Point series are drawn according to their Type string; any value other
                        ' than PtS, Line or Col draws nothing.
                        Select Case ptObject.Type
                            Case "PtS"
                                ptSymb.DrawPoints(e.Graphics, ptObject.pointList, ptObject.definitionList, m, chartPane.chartBase)
                            Case "Line"
                                ptSymb.DrawLines(e.Graphics, ptObject.pointList, ptObject.definitionList, m, chartPane.chartBase)
                            Case "Col"
                                ptSymb.DrawBars(e.Graphics, ptObject.pointList, ptObject.definitionList, m, chartPane.chartBase)
                        End Select

                    ElseIf TypeOf (m_ProfilesCol.Item(prName)) Is pInter Then
                        Dim ptObject As pInter = CType(m_ProfilesCol.Item(prName), pInter)

                        ' PtS draws each interval on its own and Area builds one outline per
                        ' interval; other types draw nothing.
                        Select Case ptObject.Type
                            Case "PtS"
                                Dim ptSymb As profileSymbology = CType(m_SymbologyCol.Item(prName), profileSymbology)
                                For Each point As sInter In ptObject.pointList
                                    ptSymb.DrawPointInter(e.Graphics, point, m, chartPane.chartBase)
                                Next

                            Case "Area"
                                Dim shadow As New Drawing2D.GraphicsPath
                                Dim ptSymb As profileSymbology = CType(m_SymbologyCol.Item(prName), profileSymbology)
                                ' Saved so the per-interval colours set below can be undone after
                                ' the loop.
                                Dim tempColor As Color = ptSymb.Line.color
                                Dim lastX As Single
                                For Each interv As sInter In ptObject.pointList
                                    Dim polyg As New Drawing2D.GraphicsPath
                                    Dim pList As New List(Of PointF)
                                    Dim lastSet As Boolean = False
                                    For j As Integer = 0 To interv.grPath.PathPoints.Length - 1
                                        Dim ipoint As PointF = interv.grPath.PathPoints(j)
                                        ' Builds an outline that drops to chartBase around gaps: a
                                        ' NoValueDouble Y becomes chartBase, a gap after real
                                        ' values first adds a point at the previous X on
                                        ' chartBase, and real values after a gap start with a
                                        ' point at their X on chartBase. Ys 5, gap, 7 at X 0, 1, 2
                                        ' give (0,5), (0,base), (1,base), (2,base), (2,7).
                                        Select Case ipoint.Y
                                            Case AppGlobals.NoValueDouble
                                                If j = 0 Then
                                                    ipoint.Y = chartPane.chartBase
                                                    pList.Add(ipoint)
                                                Else
                                                    If lastSet Then
                                                        ipoint.Y = chartPane.chartBase
                                                        pList.Add(ipoint)
                                                    Else
                                                        pList.Add(New PointF(lastX, chartPane.chartBase))
                                                        ipoint.Y = chartPane.chartBase
                                                        pList.Add(ipoint)
                                                    End If
                                                End If
                                                lastSet = True
                                            Case Else
                                                If lastSet Then
                                                    pList.Add(New PointF(ipoint.X, chartPane.chartBase))
                                                    pList.Add(ipoint)
                                                Else
                                                    pList.Add(ipoint)

                                                End If
                                                lastSet = False
                                        End Select
                                        lastX = ipoint.X
                                    Next
                                    ' AddLines joins the points as one open figure, which is then
                                    ' moved into pixel space with the same matrix as the other
                                    ' layers.
                                    polyg.AddLines(pList.ToArray)
                                    polyg.Transform(m)

                                    ' With layerSymbol set, each interval is drawn in its own
                                    ' colour from interv.Color; the saved colour is put back after
                                    ' the loop so the stored style keeps its own.
                                    If ptSymb.layerSymbol Then
                                        ptSymb.Line.color = Color.FromArgb(interv.Color)
                                    End If
                                    ptSymb.DrawPathInter(e.Graphics, polyg, m)
                                Next

                                ' Labels for all intervals are drawn once, after the outlines,
                                ' with the restored colour.
                                ptSymb.Line.color = tempColor
                                ptSymb.DrawLabelInter(e.Graphics, ptObject.pointList, m, chartPane.chartBase)

                        End Select

                    End If
                Next

                ' Visibility runs are drawn after all layers and still inside the clip.
                If Not m_VisCol Is Nothing Then
                    For Each visIt As sVisibility In m_VisCol
                        m_VisSym.DrawVisibility(e.Graphics, visIt, m)
                    Next
                End If

                ' Clipping is reset first so the outline around the pane is drawn in full.
                e.Graphics.ResetClip()
                m_lagChartLine.Draw(e.Graphics, r)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Only refreshes zScale and repaints; the repaint is what adapts margins and scales to the
        ''' new size.
        ''' </summary>
        Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
            MyBase.OnResize(e)
            Try
                zScale = m_ChartDet.scaleY / m_ChartDet.scaleX
                Me.Refresh()

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Scales around a fixed pixel: offsetX and offsetY are its distances from the pane's left
        ''' and bottom edges, and the data under it stays put. With scaleX 1, stored offset 0, wIncr
        ''' 1.1 and the point 100 px from the left edge, the new offset is 100 * (1 - 1.1) = -10 and
        ''' station 100 lands at -10 + 110 = 100 px again.
        ''' </summary>
        Friend Sub ZoomPane(ByVal offsetX As Double, ByVal offsetY As Double, ByVal wIncr As Double, ByVal yIncr As Double)
            ' X uses (1 - wIncr) while Y below uses (incr - 1), because pixel X grows with station
            ' but the matrix subtracts height, so the Y offset enters with the opposite sign.
            Dim ox As Single = CSng(offsetX * (1 - wIncr))

            Dim pxScale As Double = chartPane.scaleX * wIncr

            ' A rejected step shows a message and returns before any field changes, so the X and Y
            ' scales are not left half updated.
            If pxScale > m_minZoomPx Then
                MsgBox("Zoom limit reached")
                Exit Sub
            End If

            If pxScale < m_maxZoomPx Then
                MsgBox("Zoom limit reached")
                Exit Sub
            End If

            m_ChartDet.offsetX = CSng(chartPane.offsetX * wIncr) + ox

            m_ChartDet.scaleX = chartPane.scaleX * wIncr


            ' Auto mode scales height by its own factor, which OnPaint uses when only the pane
            ' height changed.
            If m_ChartDet.zScaleAuto Then
                Dim oy As Single = CSng(offsetY * (yIncr - 1))

                m_ChartDet.offsetY = CSng(chartPane.offsetY * yIncr) + oy

                m_ChartDet.scaleY = chartPane.scaleY * yIncr
            Else
                ' Fixed-ratio mode ignores yIncr: scaleX has just changed, so zScale * new scaleX
                ' / old scaleY is the factor that restores scaleY = zScale * scaleX. With zScale
                ' 10, scaleX 0.5 to 0.55 and scaleY 5, the factor is 1.1 and scaleY becomes 5.5.
                Dim ppIncr As Double = Me.zScale * m_ChartDet.scaleX / m_ChartDet.scaleY

                Dim oy As Single = CSng(offsetY * (ppIncr - 1))

                m_ChartDet.offsetY = CSng(chartPane.offsetY * ppIncr) + oy

                m_ChartDet.scaleY = chartPane.scaleY * ppIncr
            End If

        End Sub

        ''' <summary>
        ''' Must run before configChart. Every style comes from My.Settings, and the left and bottom
        ''' margins are recomputed on every paint.
        ''' </summary>
        Public Sub initChart()
            Try
                ' Uses the client size at call time; OnPaint replaces this rectangle on every
                ' paint.
                Dim rect As New RectangleF(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)

                m_ChartTitle = New Title
                m_ChartTitle.titleText = My.Settings.TitleText
                m_ChartTitle.titleFont = My.Settings.TitleFont
                m_ChartTitle.titleColor = My.Settings.TitleColor
                m_ChartTitle.Fill = New Fill(My.Settings.TitleBackColor)
                m_ChartTitle.Fill.pType = StyleParser.getFillStyle(My.Settings.TitleBackFillType)
                m_ChartTitle.Border = New BaseLine(My.Settings.TitleBackLineColor, 2, True)
                m_ChartTitle.displayBack = My.Settings.TitleBackDisplay
                m_ChartTitle.Visible = My.Settings.TitleVisible
                m_ChartTitle.Left = My.Settings.TitleLeft
                m_ChartTitle.Top = My.Settings.TitleTop

                m_lagChartLine = New BaseLine(My.Settings.ChartLineColor)
                m_lagChartLine.style = StyleParser.getDashStyle(My.Settings.ChartLineStyle)
                m_lagChartLine.width = My.Settings.ChartLineWidth
                m_lagChartLine.visible = True

                m_chartFill = New Fill(My.Settings.ChartFillColor)
                m_chartFill.pColor2 = My.Settings.ChartFillColor2
                m_chartFill.pType = StyleParser.getFillStyle(My.Settings.ChartFillType)
                m_chartFill.pHatch = StyleParser.getHatchStyle(My.Settings.ChartFillHatchStyle)
                m_chartFill.pGradientMode = StyleParser.getGradientStyle(My.Settings.ChartFillGradientStyle)


                m_Chart = New BasePane(My.Settings.TitleText, rect)
                ' Top and right margins keep these values; configChart and OnPaint change only the
                ' left and bottom ones.
                m_Chart.Margin.Top = 50
                m_Chart.Margin.Right = 20
                m_Chart.Border.width = 2
                m_Chart.Border.color = Color.Blue
                m_Chart.Fill.pColor = My.Settings.ControlFillColor
                m_Chart.Fill.pColor2 = My.Settings.ControlFillColor2
                m_Chart.Fill.pType = StyleParser.getFillStyle(My.Settings.ControlFillType)
                m_Chart.Fill.pGradientMode = StyleParser.getGradientStyle(My.Settings.ControlFillGradientStyle)
                m_Chart.Fill.pHatch = StyleParser.getHatchStyle(My.Settings.ControlFillHatchStyle)

                ' Axes are built last; each axis method logs its own failures, so they do not
                ' reach the handler here.
                initializeXaxis()
                initializeYaxis()

            Catch ex As Exception
                ' Errors are written to the log and swallowed, so members after the failing step
                ' stay unset.
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":initchart"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Fits the chart to all loaded data and prepares each profile for drawing: extent,
        ''' label-based margins, pane bounds, scales through configExtent, then a default style and
        ''' a layer entry for each profile lacking one. chartPane, both axes and all collections are
        ''' read here, so initChart and the property setters have to run first.
        ''' </summary>
        Public Sub configChart()
            Try
                calculateExtent()

                Dim g As Graphics = CreateGraphics()
                Dim ytickSize As Integer
                Dim pxHeight As Integer
                Dim rightLabel As String
                Dim leftLabel As String

                ' Picks label decimals from the step between numLabels labels: heights 10 to 12
                ' with 8 labels give a step of 0.25, Log10 about -0.6, floor -1 and format N1;
                ' heights 0 to 1000 give a step of 125, exponent 2 and format N0. A completed
                ' calculateExtent leaves maxHeight above minHeight, so the step is positive.
                Dim inc As Double = (maxHeight - minHeight) / m_yAxisPane.numLabels
                Dim labExp As Double = Math.Floor(Math.Log10(Math.Abs(inc)))


                Dim format As String

                If labExp < 0 Then
                    format = "N" + Math.Abs(CInt(labExp)).ToString
                Else
                    format = "N0"
                End If

                rightLabel = CStr(maxHeight.ToString(format))
                Dim size As SizeF = g.MeasureString(rightLabel, m_yAxisPane.axizFont)
                leftLabel = CStr(minHeight.ToString(format))
                Dim lsize As SizeF = g.MeasureString(leftLabel, m_yAxisPane.axizFont)

                ytickSize = CInt(Math.Max(size.Width, lsize.Width))
                pxHeight = Math.Max(m_yAxisPane.majorTickLength, m_yAxisPane.minorTickLength)
                ' Same rounding as OnPaint, but measured from the minimum and maximum heights
                ' rather than the pane edges; these margins size the pane that configExtent fits,
                ' and the first paint recomputes them and rescales through ZoomPane if the size
                ' comes out different.
                m_Chart.Margin.Left = ((ytickSize + pxHeight + 5) \ 10 + 1) * 10
                rightLabel = CStr(m_ChartDet.xMax.ToString("N0"))
                size = g.MeasureString(rightLabel, m_xAxisPane.axizFont)
                g.Dispose()

                pxHeight = Math.Max(m_xAxisPane.majorTickLength, m_xAxisPane.minorTickLength)
                m_Chart.Margin.Bottom = ((CInt(size.Height) + pxHeight + 10) \ 10 + 1) * 10


                m_ChartDet.pxLeft = CSng(m_Chart.Rect.Left + m_Chart.Margin.Left)
                m_ChartDet.pxTop = CSng(m_Chart.Rect.Top + m_Chart.Margin.Top)
                ' Stored here so the first paint only rescales when its own margins give a
                ' different pane size.
                m_ChartDet.paneWidth = CInt(m_Chart.Rect.Width - m_Chart.Margin.Left - m_Chart.Margin.Right)
                m_ChartDet.paneHeight = CInt(m_Chart.Rect.Height - m_Chart.Margin.Top - m_Chart.Margin.Bottom)
                m_ChartDet.pxRight = m_ChartDet.pxLeft + m_ChartDet.paneWidth
                m_ChartDet.pxBottom = m_ChartDet.pxTop + m_ChartDet.paneHeight
                ' Read before configExtent, which chooses scaleY from them.
                m_ChartDet.zScaleAuto = My.Settings.ZScaleAuto
                m_ChartDet.userZScale = My.Settings.UserZScale
                configExtent()
                ' Reset so the first profile in collection order becomes the active one.
                activeProfile = String.Empty
                Dim profi As Profile
                For Each profi In m_ProfilesCol
                    Dim prName As String = profi.Name
                    If activeProfile = String.Empty Then
                        activeProfile = prName
                    End If
                    ' A profile without a style gets random line, fill and symbol colours; its
                    ' symbol starts with visible False while the style itself is visible and
                    ' labels points. PtS profiles get their own point, label and vertical
                    ' visibility values.
                    If Not m_SymbologyCol.Contains(prName) Then
                        Dim baseLine As New BaseLine(StyleParser.GetRandomColor, 1, True)
                        Dim ptFill As New Fill(StyleParser.GetRandomColor)
                        Dim defaultSymbol As New Symbol(symbolType.Circle, StyleParser.GetRandomColor)
                        defaultSymbol.Size = 4
                        defaultSymbol.Border = New BaseLine(Color.Black, 1, True)
                        defaultSymbol.Fill = New Fill(StyleParser.GetRandomColor, StyleParser.GetRandomColor, 0)
                        defaultSymbol.pointVisible = 7
                        defaultSymbol.labelFont = New Font("Helvetica", 8)
                        defaultSymbol.labelColor = Color.Red
                        defaultSymbol.labelBackground = Color.Azure
                        defaultSymbol.labelBorder = Color.Blue
                        defaultSymbol.labelPrecision = 1
                        defaultSymbol.labelBackDisplay = True
                        defaultSymbol.labelVisible = 7
                        defaultSymbol.Vertical = New BaseLine(Color.Blue, 1, True)
                        defaultSymbol.verticalVisible = 7
                        defaultSymbol.visible = False
                        If profi.Type = "PtS" Then
                            defaultSymbol.pointVisible = 8
                            defaultSymbol.labelVisible = 0
                            defaultSymbol.verticalVisible = 0
                        End If
                        Dim smbOject As New profileSymbology(prName, baseLine, ptFill)
                        smbOject.Type = "Est"
                        smbOject.symbol = defaultSymbol
                        smbOject.visible = True
                        smbOject.labelPoints = True
                        smbOject.layerSymbol = True
                        m_SymbologyCol.Add(smbOject, prName)
                    End If

                    ' Preview image for the layer entry. An entry is added only when no layer has
                    ' this name, and at the end of the list, so it is drawn before, and beneath,
                    ' the entries already there.
                    Dim bmResampled As Bitmap = createProfileImage(prName)

                    Dim layerDef As New layerDef(prName, "Est", bmResampled)
                    Dim exists As Boolean = False

                    For Each lygroup As layerDef In m_layers
                        If lygroup.pName = layerDef.pName Then
                            exists = True
                            Exit For
                        End If
                    Next

                    If Not exists Then m_layers.Add(layerDef)
                Next

                Me.Refresh()


            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":configChart"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the X axis from settings with fixed scale steps, zero decimals and eight labels;
        ''' a failure is logged and leaves the axis only partly set.
        ''' </summary>
        Private Sub initializeXaxis()
            Try
                m_xAxisPane = New AxisX
                m_xAxisPane.axizFont = My.Settings.AxisXFont
                m_xAxisPane.tColor = My.Settings.AxisXFontColor
                m_xAxisPane.majorScale = 200
                m_xAxisPane.minorScale = 5
                m_xAxisPane.decimals = 0
                m_xAxisPane.numLabels = 8

                m_xAxisPane.majorTick = New BaseLine(My.Settings.XmajorTickColor)
                m_xAxisPane.majorTick.style = DashStyle.Solid
                m_xAxisPane.majorTickLength = My.Settings.XmajorTickLength
                m_xAxisPane.majorTick.visible = My.Settings.XmajorTickVisible

                m_xAxisPane.minorTick = New BaseLine(My.Settings.XminorTickColor)
                m_xAxisPane.minorTick.style = DashStyle.Solid
                m_xAxisPane.minorTickLength = My.Settings.XminorTickLength
                m_xAxisPane.minorTick.visible = My.Settings.XminorTickVisible

                m_xAxisPane.majorGrid = New BaseLine(My.Settings.XmajorGridColor)
                m_xAxisPane.majorGrid.style = StyleParser.getDashStyle(My.Settings.XmajorGridStyle)
                m_xAxisPane.majorGrid.width = My.Settings.XmajorGridWidth
                m_xAxisPane.majorGrid.visible = My.Settings.XmajorGridVisible

                m_xAxisPane.minorGrid = New BaseLine(My.Settings.XminorGridColor)
                m_xAxisPane.minorGrid.style = StyleParser.getDashStyle(My.Settings.XminorGridStyle)
                m_xAxisPane.minorGrid.width = My.Settings.XminorGridWidth
                m_xAxisPane.minorGrid.visible = My.Settings.XminorGridVisible

            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":initchart"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the Y axis the same way; its decimals value 0 is what OnPaint uses to format the
        ''' edge heights when sizing the left margin.
        ''' </summary>
        Private Sub initializeYaxis()
            Try
                m_yAxisPane = New AxisY
                m_yAxisPane.axizFont = My.Settings.AxisYFont
                m_yAxisPane.tColor = My.Settings.AxisYFontColor
                m_yAxisPane.majorScale = 200
                m_yAxisPane.minorScale = 5
                m_yAxisPane.decimals = 0
                m_yAxisPane.numLabels = 8


                m_yAxisPane.majorTick = New BaseLine(My.Settings.YmajorTickColor)
                m_yAxisPane.majorTick.style = DashStyle.Solid
                m_yAxisPane.majorTick.visible = My.Settings.YmajorTickVisible
                m_yAxisPane.majorTickLength = My.Settings.YmajorTickLength

                m_yAxisPane.minorTick = New BaseLine(My.Settings.YminorTickColor)
                m_yAxisPane.minorTick.style = DashStyle.Solid
                m_yAxisPane.minorTickLength = My.Settings.YminorTickLength
                m_yAxisPane.minorTick.visible = My.Settings.YminorTickVisible

                m_yAxisPane.majorGrid = New BaseLine(My.Settings.YmajorGridColor)
                m_yAxisPane.majorGrid.style = StyleParser.getDashStyle(My.Settings.YmajorGridStyle)
                m_yAxisPane.majorGrid.width = My.Settings.YmajorGridWidth
                m_yAxisPane.majorGrid.visible = My.Settings.YmajorGridVisible

                m_yAxisPane.minorGrid = New BaseLine(My.Settings.YminorGridColor)
                m_yAxisPane.minorGrid.style = StyleParser.getDashStyle(My.Settings.YminorGridStyle)
                m_yAxisPane.minorGrid.width = My.Settings.YminorGridWidth
                m_yAxisPane.minorGrid.visible = My.Settings.YminorGridVisible

            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":Config Yaxis"
                Dim oExcept As Boolean = False
                LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub


        ''' <summary>
        ''' Recomputes the extent from scratch: the first Profile sets xMin, xMax and both heights,
        ''' later Profiles only widen them, and pPoint items then widen the height range while
        ''' skipping NoValueDouble. pInter items do not affect the extent, and without any Profile
        ''' the previous values stay.
        ''' </summary>
        Public Sub calculateExtent()
            Try
                Dim i As Integer = 0


                ' i counts Profiles seen, not collection items, so a pPoint stored first does not
                ' take the first-profile branch.
                For Each pr In m_ProfilesCol
                    If TypeOf (pr) Is Profile Then
                        Dim prf As Profile = CType(pr, Profile)
                        If i = 0 Then
                            m_ChartDet.xMin = prf.MinStationing
                            m_ChartDet.xMax = prf.MaxStationing
                            m_minHeight = prf.MinHeight
                            m_maxHeight = prf.MaxHeight
                        Else
                            If prf.MinStationing < m_ChartDet.xMin Then m_ChartDet.xMin = prf.MinStationing
                            If prf.MaxStationing > m_ChartDet.xMax Then m_ChartDet.xMax = prf.MaxStationing
                            If prf.MinHeight < m_minHeight Then m_minHeight = prf.MinHeight
                            If prf.MaxHeight > m_maxHeight Then m_maxHeight = prf.MaxHeight
                        End If
                        i = i + 1
                    End If

                Next
                ' Profile minimum and maximum values of 1000000000 and -1000000000 are replaced
                ' with a range of 0 to 1, and a range without height (a flat profile) gets 1.
                If m_minHeight = 1000000000 Then m_minHeight = 0
                If m_maxHeight = -1000000000 Then m_maxHeight = m_minHeight + 1
                If m_maxHeight <= m_minHeight Then m_maxHeight = m_minHeight + 1

                ' Point series are applied after the flat-range adjustment, so they can only widen
                ' a range that is already at least one unit tall.
                For Each pr1 In m_ProfilesCol
                    If TypeOf (pr1) Is pPoint Then
                        Dim ptObject As pPoint = CType(pr1, pPoint)
                        If ptObject.MinHeight <> AppGlobals.NoValueDouble Then
                            If ptObject.MinHeight < m_minHeight Then m_minHeight = ptObject.MinHeight
                        End If
                        If ptObject.MaxHeight <> AppGlobals.NoValueDouble AndAlso ptObject.MaxHeight > m_maxHeight Then m_maxHeight = ptObject.MaxHeight
                    End If
                Next
            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":calculateExtent"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub


        ''' <summary>
        ''' Turns the height extent into rounded axis limits and fits both scales to the pane; it
        ''' also resets the zoom limits and scrolls back to station 0.
        ''' </summary>
        Public Sub configExtent()
            Dim rangeY As Single
            Dim minH As Single
            Dim maxH As Single
            Dim scaleVal As Double
            Dim baseCoord As Double
            Dim minDy As Double
            Dim maxDy As Double
            Dim minRoundY As Double
            Dim maxRoundY As Double

            Try

                ' Pads 10% on each side and rounds to the power of ten at or below the pad:
                ' heights 100 to 200 give a pad of 10, base 10, minH 90 and maxH 210, so yMin = 9
                ' * 10 = 90 and yMax = (21 + 1) * 10 = 220. yMax lies one base step above the
                ' floor even when maxH is already a multiple.
                rangeY = (maxHeight - minHeight) * 0.1F
                minH = minHeight - rangeY
                maxH = maxHeight + rangeY
                scaleVal = Math.Floor(Math.Log10(rangeY))
                baseCoord = 10 ^ scaleVal

                minDy = Math.Floor(minH / baseCoord)

                minRoundY = minDy * baseCoord
                maxDy = Math.Floor(maxH / baseCoord)
                maxRoundY = (maxDy + 1) * baseCoord

                m_ChartDet.yMin = CSng(minRoundY)
                m_ChartDet.yMax = CSng(maxRoundY)

                ' In auto mode the chart base is the rounded lower limit; otherwise it is a fixed
                ' setting that may lie outside the data.
                If My.Settings.ChartBaseAuto Then
                    m_ChartDet.chartBase = m_ChartDet.yMin
                Else
                    m_ChartDet.chartBase = My.Settings.ChartBase
                End If

                ' The horizontal fit runs from station 0, not from xMin, up to xMax: a 600 px pane
                ' and xMax 1200 give 0.5 px per station unit.
                m_ChartDet.scaleX = m_ChartDet.paneWidth / m_ChartDet.xMax

                ' The vertical fit covers both the data limits and the chart base, so a fixed base
                ' below the data still fits in the pane.
                Dim yHighest As Double = Math.Max(m_ChartDet.yMax, m_ChartDet.chartBase)
                Dim yLowest As Double = Math.Min(m_ChartDet.yMin, m_ChartDet.chartBase)

                ' Auto mode fills the pane height: 260 px over 90 to 220 gives 2 px per unit.
                ' Otherwise scaleY = userZScale * scaleX, a fixed ratio of vertical to horizontal
                ' scale.
                If m_ChartDet.zScaleAuto Then
                    m_ChartDet.scaleY = m_ChartDet.paneHeight / (yHighest - yLowest)
                Else
                    m_ChartDet.scaleY = m_ChartDet.userZScale * m_ChartDet.scaleX
                End If

                ' Limits relative to this fit: later zooming may take scaleX from 1/1000 to 1000
                ' times its fitted value.
                m_minZoomPx = m_ChartDet.scaleX * 1000
                m_maxZoomPx = m_ChartDet.scaleX / 1000

                m_ChartDet.offsetX = 0

                ' Puts yLowest on the pane's bottom edge: with scaleY 2 and yLowest 90, offsetY =
                ' 180 and the matrix maps height 90 to pxBottom.
                m_ChartDet.offsetY = CSng(yLowest * m_ChartDet.scaleY)

                Me.Refresh()
            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":configureExtent"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try

        End Sub

        ''' <summary>
        ''' Widens the stored height extent by the given range and refits only the vertical axis,
        ''' keeping scaleX, offsetX and the zoom limits, so the horizontal view stays as it was. The
        ''' parameters hide the minHeight and maxHeight properties, so the stored extent is reached
        ''' through the m_ fields here.
        ''' </summary>
        Public Sub configAnimationExtent(ByVal minHeight As Single, ByVal maxHeight As Single)
            Try

                If minHeight < m_minHeight Then m_minHeight = minHeight
                If maxHeight > m_maxHeight Then m_maxHeight = maxHeight

                Dim rangeY As Single
                Dim minH As Single
                Dim maxH As Single
                Dim scaleVal As Double
                Dim baseCoord As Double
                Dim minDy As Double
                Dim maxDy As Double
                Dim minRoundY As Double
                Dim maxRoundY As Double

                ' Same padding and rounding as configExtent, applied to the widened extent.
                rangeY = (m_maxHeight - m_minHeight) * 0.1F
                minH = m_minHeight - rangeY
                maxH = m_maxHeight + rangeY
                scaleVal = Math.Floor(Math.Log10(rangeY))
                baseCoord = 10 ^ scaleVal

                minDy = Math.Floor(minH / baseCoord)

                minRoundY = minDy * baseCoord
                maxDy = Math.Floor(maxH / baseCoord)
                maxRoundY = (maxDy + 1) * baseCoord

                m_ChartDet.yMin = CSng(minRoundY)
                m_ChartDet.yMax = CSng(maxRoundY)

                If My.Settings.ChartBaseAuto Then
                    m_ChartDet.chartBase = m_ChartDet.yMin
                Else
                    m_ChartDet.chartBase = My.Settings.ChartBase
                End If

                Dim yHighest As Double = Math.Max(m_ChartDet.yMax, m_ChartDet.chartBase)
                Dim yLowest As Double = Math.Min(m_ChartDet.yMin, m_ChartDet.chartBase)

                If m_ChartDet.zScaleAuto Then
                    m_ChartDet.scaleY = m_ChartDet.paneHeight / (yHighest - yLowest)
                Else
                    m_ChartDet.scaleY = m_ChartDet.userZScale * m_ChartDet.scaleX
                End If

                m_ChartDet.offsetY = CSng(yLowest * m_ChartDet.scaleY)

                Me.Refresh()


            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":configureExtent"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Adds one item under its Name unless that key already exists, gives it a default style
        ''' and a layer entry on top, and refits. Profile and pPoint items run calculateExtent and
        ''' configExtent even when already present; pInter items are first passed to
        ''' IntersectProfile with their parent profile and leave the extent alone.
        ''' </summary>
        Public Sub addProfile(ByRef newProfile As Object)
            Try
                If TypeOf (newProfile) Is Profile Then
                    Dim prf As Profile = CType(newProfile, Profile)
                    ' Collection.Add throws on a duplicate key, so each branch checks Contains
                    ' first; keys of a VB Collection compare without regard to case.
                    If Not m_ProfilesCol.Contains(prf.Name) Then
                        m_ProfilesCol.Add(prf, prf.Name)
                        If prf.MinHeight < m_minHeight Then m_minHeight = CSng(prf.MinHeight)
                        If prf.MaxHeight > m_maxHeight Then m_maxHeight = CSng(prf.MaxHeight)

                        If Not m_SymbologyCol.Contains(prf.Name) Then
                            Dim baseLine As New BaseLine(StyleParser.GetRandomColor(), 1, True)
                            Dim prFill As New Fill(StyleParser.GetRandomColor())
                            Dim defaultSymbol As New Symbol(symbolType.Circle, StyleParser.GetRandomColor)
                            defaultSymbol.Size = 4
                            defaultSymbol.Border = New BaseLine(Color.Black, 1, True)
                            defaultSymbol.Fill = New Fill(StyleParser.GetRandomColor, StyleParser.GetRandomColor, 0)
                            defaultSymbol.pointVisible = 7
                            defaultSymbol.labelFont = New Font("Helvetica", 8)
                            defaultSymbol.labelColor = Color.Red
                            defaultSymbol.labelBackground = Color.Azure
                            defaultSymbol.labelBorder = Color.Blue
                            defaultSymbol.labelPrecision = 1
                            defaultSymbol.labelBackDisplay = True
                            defaultSymbol.labelVisible = 7
                            defaultSymbol.Vertical = New BaseLine(Color.Blue, 1, True)
                            defaultSymbol.verticalVisible = 7
                            defaultSymbol.visible = False
                            defaultSymbol.labelPosition = 3
                            Dim smbOject As New profileSymbology(prf.Name, baseLine, prFill)
                            smbOject.Type = "Est"
                            smbOject.symbol = defaultSymbol
                            smbOject.visible = True
                            smbOject.labelPoints = True
                            smbOject.layerSymbol = True
                            m_SymbologyCol.Add(smbOject, prf.Name)
                        End If

                        ' Inserting at index 0 puts the new layer on top in OnPaint's reverse
                        ' walk.
                        Dim bmResampled As Bitmap = createProfileImage(prf.Name)
                        Dim layerDef As New layerDef(prf.Name, "Est", bmResampled)

                        If Not m_layers.Contains(layerDef) Then m_layers.Insert(0, layerDef)
                    End If

                    ' calculateExtent rebuilds the heights from all items, so the extent matches
                    ' the collection after the add.
                    calculateExtent()
                    configExtent()
                ElseIf TypeOf (newProfile) Is pPoint Then
                    Dim ps As pPoint = CType(newProfile, pPoint)

                    If Not m_ProfilesCol.Contains(ps.Name) Then
                        m_ProfilesCol.Add(ps, ps.Name)
                        If Not m_SymbologyCol.Contains(ps.Name) Then
                            Dim smbObject As profileSymbology = Nothing
                            ' Defaults differ by Type: PtS uses pointVisible 1, labelVisible 1 and
                            ' verticalVisible 0, while Line and Col use 7 for all three; none of
                            ' these styles labels points.
                            Select Case ps.Type
                                Case "PtS"
                                    Dim defaultSymbol As New Symbol(symbolType.Circle, StyleParser.GetRandomColor)
                                    Dim baseLine As New BaseLine(StyleParser.GetRandomColor(), 1, True)
                                    Dim ptFill As New Fill(StyleParser.GetRandomColor())
                                    defaultSymbol.Size = 4
                                    defaultSymbol.Border = New BaseLine(Color.Black, 1, True)
                                    defaultSymbol.Fill = New Fill(StyleParser.GetRandomColor, StyleParser.GetRandomColor, 0)
                                    defaultSymbol.pointVisible = 1
                                    defaultSymbol.labelFont = New Font("Helvetica", 8)
                                    defaultSymbol.labelColor = Color.Red
                                    defaultSymbol.labelBackground = Color.Azure
                                    defaultSymbol.labelBorder = Color.Blue
                                    defaultSymbol.labelPrecision = 1
                                    defaultSymbol.labelBackDisplay = True
                                    defaultSymbol.labelVisible = 1
                                    defaultSymbol.Vertical = New BaseLine(Color.Blue, 1, True)
                                    defaultSymbol.verticalVisible = 0
                                    defaultSymbol.labelPosition = 3
                                    smbObject = New profileSymbology(ps.Name, baseLine, ptFill)
                                    smbObject.Type = "PtS"
                                    smbObject.symbol = defaultSymbol
                                    smbObject.visible = True
                                    smbObject.labelPoints = False
                                Case "Line"
                                    Dim defaultSymbol As New Symbol(symbolType.Circle, StyleParser.GetRandomColor)
                                    Dim baseLine As New BaseLine(StyleParser.GetRandomColor(), 1, True)
                                    Dim ptFill As New Fill(StyleParser.GetRandomColor())
                                    defaultSymbol.Size = 4
                                    defaultSymbol.Border = New BaseLine(Color.Black, 1, True)
                                    defaultSymbol.Fill = New Fill(StyleParser.GetRandomColor, StyleParser.GetRandomColor, 0)
                                    defaultSymbol.pointVisible = 7
                                    defaultSymbol.labelFont = New Font("Helvetica", 8)
                                    defaultSymbol.labelColor = Color.Red
                                    defaultSymbol.labelBackground = Color.Azure
                                    defaultSymbol.labelBorder = Color.Blue
                                    defaultSymbol.labelPrecision = 1
                                    defaultSymbol.labelBackDisplay = True
                                    defaultSymbol.labelVisible = 7
                                    defaultSymbol.Vertical = New BaseLine(Color.Blue, 1, True)
                                    defaultSymbol.verticalVisible = 7
                                    defaultSymbol.labelPosition = 3
                                    smbObject = New profileSymbology(ps.Name, baseLine, ptFill)
                                    smbObject.Type = "Line"
                                    smbObject.symbol = defaultSymbol
                                    smbObject.visible = True
                                    smbObject.labelPoints = False
                                Case "Col"
                                    Dim defaultSymbol As New Symbol(symbolType.Circle, StyleParser.GetRandomColor)
                                    Dim baseLine As New BaseLine(StyleParser.GetRandomColor(), 1, True)
                                    Dim ptFill As New Fill(StyleParser.GetRandomColor())
                                    defaultSymbol.Size = 4
                                    defaultSymbol.Border = New BaseLine(Color.Black, 1, True)
                                    defaultSymbol.Fill = New Fill(StyleParser.GetRandomColor, StyleParser.GetRandomColor, 0)
                                    defaultSymbol.pointVisible = 7
                                    defaultSymbol.labelFont = New Font("Helvetica", 8)
                                    defaultSymbol.labelColor = Color.Red
                                    defaultSymbol.labelBackground = Color.Azure
                                    defaultSymbol.labelBorder = Color.Blue
                                    defaultSymbol.labelPrecision = 1
                                    defaultSymbol.labelBackDisplay = True
                                    defaultSymbol.labelVisible = 7
                                    defaultSymbol.Vertical = New BaseLine(Color.Blue, 1, True)
                                    defaultSymbol.verticalVisible = 7
                                    defaultSymbol.labelPosition = 3
                                    smbObject = New profileSymbology(ps.Name, baseLine, ptFill)
                                    smbObject.Type = "Col"
                                    smbObject.symbol = defaultSymbol
                                    smbObject.visible = True
                                    smbObject.labelPoints = False
                            End Select
                            m_SymbologyCol.Add(smbObject, ps.Name)
                        End If

                        Dim bmResampled As Bitmap = createProfileImage(ps.Name)

                        Dim layerDef As New layerDef(ps.Name, "PtS", bmResampled)

                        If Not m_layers.Contains(layerDef) Then m_layers.Insert(0, layerDef)
                    End If

                    calculateExtent()
                    configExtent()
                ElseIf TypeOf (newProfile) Is pInter Then
                    Dim ps As pInter = CType(newProfile, pInter)
                    If Not m_ProfilesCol.Contains(ps.Name) Then
                        ' The parent is looked up by ps.Surface and must already be stored as a
                        ' Profile; the interval item goes through IntersectProfile before it is
                        ' added, so it is stored with that result.
                        Dim parPrf As Profile = CType(m_ProfilesCol(ps.Surface), Profile)

                        SurfaceLayerTools.IntersectProfile(ps, parPrf)
                        m_ProfilesCol.Add(ps, ps.Name)

                        If Not m_SymbologyCol.Contains(ps.Name) Then
                            Dim baseLine As New BaseLine(StyleParser.GetRandomColor(), 3, True)
                            Dim ptFill As New Fill(StyleParser.GetRandomColor())
                            Dim defaultSymbol As New Symbol(symbolType.Circle, StyleParser.GetRandomColor)
                            defaultSymbol.Size = 4
                            defaultSymbol.Border = New BaseLine(Color.Black, 1, True)
                            defaultSymbol.Fill = New Fill(StyleParser.GetRandomColor, StyleParser.GetRandomColor, 0)
                            defaultSymbol.pointVisible = 7
                            defaultSymbol.labelFont = New Font("Helvetica", 8)
                            defaultSymbol.labelColor = Color.Red
                            defaultSymbol.labelBackground = Color.Azure
                            defaultSymbol.labelBorder = Color.Blue
                            defaultSymbol.labelPrecision = 1
                            defaultSymbol.labelBackDisplay = True
                            defaultSymbol.labelVisible = 7
                            defaultSymbol.Vertical = New BaseLine(Color.Blue, 1, True)
                            defaultSymbol.verticalVisible = 7
                            defaultSymbol.labelPosition = 3
                            Dim smbOject As New profileSymbology(ps.Name, baseLine, ptFill)
                            smbOject.Type = ps.Type
                            smbOject.symbol = defaultSymbol
                            smbOject.visible = True
                            smbOject.labelPoints = False
                            smbOject.layerSymbol = True
                            m_SymbologyCol.Add(smbOject, ps.Name)
                        End If

                        Dim bmResampled As Bitmap = createProfileImage(ps.Name)

                        ' Layer kinds differ by branch: Est for profiles, PtS for point series and
                        ' Visibility for intervals.
                        Dim layerDef As New layerDef(ps.Name, "Visibility", bmResampled)

                        If Not m_layers.Contains(layerDef) Then m_layers.Insert(0, layerDef)
                    End If
                End If
            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":addProfile"
                Dim oExcept As Boolean = False
                LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Removes the item and its layer entry but keeps its style and label points, so a later
        ''' addProfile under the same name reuses the old style and shows the old labels. The extent
        ''' is refitted and the chart repainted whether or not the name was found.
        ''' </summary>
        Public Sub removeProfile(ByVal prName As String)
            Try

                If m_ProfilesCol.Contains(prName) Then
                    m_ProfilesCol.Remove(prName)
                    Dim layerDef As layerDef = Nothing
                    For Each ld As layerDef In m_layers
                        If ld.pName = prName Then
                            layerDef = ld
                            Exit For
                        End If
                    Next
                    Dim removed As Boolean = m_layers.Remove(layerDef)
                    ' With activeProfile empty, identifyPoint reports that no snapping profile is
                    ' in the chart until another name is set.
                    If activeProfile = prName Then
                        activeProfile = String.Empty
                    End If
                End If

                calculateExtent()
                configExtent()
                Me.Refresh()

            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":removeProfile"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Zooms about the cursor: its distances from the pane's left edge and from the bottom edge
        ''' become the fixed point for ZoomPane. Forward notches zoom in by 1.1, backward or zero
        ''' deltas zoom out by 1 / 1.1, and the size of Delta is not used.
        ''' </summary>
        Private Sub chartControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
            Try
                Dim dpx As Single = e.X - chartPane.pxLeft
                Dim dpy As Single = chartPane.pxBottom - e.Y
                Dim ratio As Double

                If e.Delta > 0 Then
                    ratio = m_Zoom
                Else
                    ratio = 1 / m_Zoom
                End If
                ZoomPane(dpx, dpy, ratio, ratio)
                Me.Refresh()

            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":Zoom"
                Dim oExcept As Boolean = False
                LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Restores the fitted view from the current extents as configExtent does, without
        ''' re-rounding yMin and yMax or resetting the zoom limits.
        ''' </summary>
        Public Sub zoomAll()
            Try

                m_ChartDet.scaleX = m_ChartDet.paneWidth / m_ChartDet.xMax

                Dim yHighest As Double = Math.Max(m_ChartDet.yMax, m_ChartDet.chartBase)
                Dim yLowest As Double = Math.Min(m_ChartDet.yMin, m_ChartDet.chartBase)

                If m_ChartDet.zScaleAuto Then
                    m_ChartDet.scaleY = m_ChartDet.paneHeight / (yHighest - yLowest)
                Else
                    m_ChartDet.scaleY = m_ChartDet.userZScale * m_ChartDet.scaleX
                End If

                m_ChartDet.offsetX = 0

                m_ChartDet.offsetY = CSng(yLowest * m_ChartDet.scaleY)

                Me.Refresh()
            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":ZoomAll"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

#Region "Identify Points"
        ''' <summary>
        ''' Reads the active profile's height and slope at the clicked station, draws them once as a
        ''' label at that point and passes the station to ElementDrawing.zoom2Screen. The label is
        ''' drawn straight onto the control, so the next repaint removes it.
        ''' </summary>
        Private Sub identifyPoint(ByRef e As System.Drawing.Point)
            Try
                ' Inverse of the matrix's X mapping, pixel x = station * scaleX + pxLeft +
                ' offsetX.
                Dim pXvalue As Double = (e.X - chartPane.pxLeft - chartPane.offsetX) / chartPane.scaleX
                Dim currX As Double
                Dim currH, nextH As Double
                Dim sProf As String

                ' Clicks outside the data's station range do nothing.
                If pXvalue < chartPane.xMin Or pXvalue > chartPane.xMax Then Exit Sub
                sProf = activeProfile
                If m_ProfilesCol.Contains(sProf) Then
                    Dim prObject As Object = m_ProfilesCol(sProf)
                    If TypeOf (prObject) Is Profile Then
                        Dim prfObject As Profile = CType(prObject, Profile)
                    ElseIf TypeOf (prObject) Is pPoint Then
                        Dim psObject As pPoint = CType(prObject, pPoint)
                        Dim smbObject As profileSymbology = CType(m_SymbologyCol(sProf), profileSymbology)

                        If smbObject.visible Then
                            Select Case smbObject.Type
                                Case "PtS"
                                Case "Line"
                                Case "Col"
                            End Select
                        End If
                    End If


                    Dim prf As Profile = CType(m_ProfilesCol(sProf), Profile)
                    Dim smb As profileSymbology = CType(m_SymbologyCol(sProf), profileSymbology)

                    If smb.visible Then

                        Dim auxDistance As String = String.Empty
                        Dim auxSlope As String = String.Empty
                        ' Linear interpolation between the last point before the click and the
                        ' first after: points (100, 10) and (200, 30) with a click at 150 give
                        ' slope 0.2, height 20 and a slope of 20 percent. A gap on either side
                        ' gives chartBase and the text undefined.
                        For Each pt As profPoint In prf.pointList
                            If pXvalue > pt.Station Then
                                currX = pt.Station
                                currH = pt.Height
                            ElseIf pXvalue = pt.Station Then
                                currH = pt.Height
                                Exit For
                            Else
                                nextH = pt.Height
                                If currH <> AppGlobals.NoValueDouble And nextH <> AppGlobals.NoValueDouble Then
                                    Dim slope As Double = (nextH - currH) / (pt.Station - currX)
                                    currH = slope * (pXvalue - currX) + currH
                                    Dim percentage As Double = slope * 100
                                    auxDistance = currH.ToString("N3")
                                    auxSlope = percentage.ToString("N3")
                                    Exit For
                                Else
                                    currH = chartPane.chartBase
                                    Dim percentage As Double = 0
                                    auxDistance = "undefined"
                                    auxSlope = "undefined"
                                    Exit For
                                End If
                            End If
                        Next
                        ' A temporary Graphics draws outside the paint cycle and is disposed once
                        ' the label is drawn.
                        Dim g As Graphics = CreateGraphics()
                        Dim labelRect As New RectangleF
                        Dim polyLabelsList As New List(Of profPoint)
                        Dim locLabel As String = "X: " & pXvalue.ToString("N3") & ControlChars.NewLine
                        locLabel = locLabel & "Y: " & auxDistance & ControlChars.NewLine
                        locLabel = locLabel & "Slope: " & auxSlope

                        Dim current As profPoint = Nothing

                        ' Same data-to-pixel mapping as OnPaint, so the label lands on the drawn
                        ' curve.
                        Dim m As New Drawing2D.Matrix(m_ChartDet.scaleX, 0, 0, -m_ChartDet.scaleY, m_ChartDet.pxLeft + m_ChartDet.offsetX, m_ChartDet.pxTop + m_ChartDet.paneHeight + m_ChartDet.offsetY)


                        current.Station = CSng(pXvalue)
                        current.Height = CSng(currH)
                        current.Type = 0
                        polyLabelsList.Add(current)

                        g.SetClip(New RectangleF(CSng(m_ChartDet.pxLeft + 1), CSng(m_ChartDet.pxTop), CSng(m_ChartDet.paneWidth - 1), CSng(m_ChartDet.paneHeight)))

                        smb.symbol.DrawLabelPoints(g, polyLabelsList, m, chartPane.chartBase, locLabel)

                        g.ResetClip()
                        g.Dispose()

                        ElementDrawing.zoom2Screen(AppGlobals.ProfileForm.pPolyline, pXvalue, "Analysing Profile")
                    Else
                        MsgBox("The snapping profile layer is not visible")
                    End If
                Else
                    MsgBox("No snapping profile in chart")
                End If
            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":identify point"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Adds a persistent label point at the given station to every Profile whose style is
        ''' visible and labels points; the height is interpolated between the neighbouring points
        ''' and stored per profile in m_PolygonLabelCol, where OnPaint draws it.
        ''' </summary>
        Friend Sub AddLabelPointsAt(ByRef pXvalue As Double)
            Try
                For Each pr In m_ProfilesCol
                    If TypeOf (pr) Is Profile Then
                        Dim prf As Profile = CType(pr, Profile)

                        Dim smb As profileSymbology = CType(m_SymbologyCol(prf.Name), profileSymbology)
                        Dim labelFlag As Boolean = smb.visible And smb.labelPoints
                        If labelFlag Then
                            Dim insertLabelPoint As Boolean = False
                            Dim auxHeight As Double
                            Dim p1, p2 As profPoint
                            Dim slope, percentage As Double

                            For Each pt As profPoint In prf.pointList
                                If pXvalue > pt.Station Then
                                    p1 = pt
                                ElseIf pXvalue = pt.Station Then
                                    p2 = pt
                                    If p2.Height = AppGlobals.NoValueDouble Or p1.Height = AppGlobals.NoValueDouble Then
                                        Exit For
                                    End If
                                    slope = (p2.Height - p1.Height) / (p2.Station - p1.Station)
                                    auxHeight = pt.Height
                                    percentage = slope * 100
                                    insertLabelPoint = True
                                    Exit For
                                Else
                                    p2 = pt
                                    If p2.Height <> AppGlobals.NoValueDouble And p1.Height <> AppGlobals.NoValueDouble Then
                                        slope = (p2.Height - p1.Height) / (p2.Station - p1.Station)
                                        auxHeight = slope * (pXvalue - p1.Station) + p1.Height
                                        percentage = slope * 100
                                        insertLabelPoint = True
                                    End If
                                    ' A gap on either side leaves the station unlabelled.
                                    Exit For
                                End If

                            Next

                            ' The label joins the profile's list, which is created on first use.
                            If insertLabelPoint Then
                                Dim current As New profPoint

                                current.Station = CSng(pXvalue)
                                current.Height = CSng(auxHeight)
                                current.Type = 0

                                If m_PolygonLabelCol.Contains(prf.Name) Then
                                    Dim collectPoints As List(Of profPoint) = CType(m_PolygonLabelCol.Item(prf.Name), List(Of profPoint))
                                    collectPoints.Add(current)
                                Else
                                    Dim collectPoints As New List(Of profPoint)
                                    collectPoints.Add(current)
                                    m_PolygonLabelCol.Add(collectPoints, prf.Name)
                                End If
                            End If


                        End If

                    End If
                Next

                Me.Refresh()

            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":identify point"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Removes one label by position from a profile's list; an index out of range raises an
        ''' exception that is logged.
        ''' </summary>
        Private Sub removeLabel(ByVal key As String, ByVal index As Integer)

            Try
                If m_PolygonLabelCol.Contains(key) Then
                    Dim pointCol As List(Of profPoint) = CType(m_PolygonLabelCol.Item(key), List(Of profPoint))
                    pointCol.RemoveAt(index)
                    Me.Refresh()
                End If
            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":Remove Label"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Empties every profile's list but keeps the keys; OnPaint skips empty lists.
        ''' </summary>
        Friend Sub ClearLabelPoints()

            Try
                For Each lbCollection As List(Of profPoint) In m_PolygonLabelCol
                    lbCollection.Clear()
                Next
                Me.Refresh()
            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":Remove Labels"
                Dim oExcept As Boolean = False
                LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Hit-tests p against the label points of every visible Profile, using the same
        ''' data-to-pixel matrix as OnPaint. Returns True when any profile reports a hit;
        ''' labelDet.labelProfile then names the last matching profile in collection order.
        ''' </summary>
        Private Function removeLabels(ByRef p As Point, ByRef labelDet As labelDetails) As Boolean
            Try
                Dim found As Boolean

                Dim gr As Graphics = CreateGraphics()
                Dim m As New Drawing2D.Matrix(m_ChartDet.scaleX, 0, 0, -m_ChartDet.scaleY, m_ChartDet.pxLeft + m_ChartDet.offsetX, m_ChartDet.pxTop + m_ChartDet.paneHeight + m_ChartDet.offsetY)
                For Each pr In m_ProfilesCol
                    If TypeOf (pr) Is Profile Then
                        Dim prf As Profile = CType(pr, Profile)

                        Dim smb As profileSymbology = CType(m_SymbologyCol.Item(prf.Name), profileSymbology)

                        If m_PolygonLabelCol.Contains(prf.Name) Then
                            Dim labelPointCollection As List(Of profPoint) = CType(m_PolygonLabelCol.Item(prf.Name), List(Of profPoint))
                            If labelPointCollection.Count > 0 Then

                                If smb.visible Then
                                    If smb.symbol.hitTest(p, gr, labelPointCollection, m, labelDet) Then
                                        found = True
                                        labelDet.labelProfile = prf.Name
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next
                gr.Dispose()
                Return found
            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":Remove Labels"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
                Return False
            End Try
        End Function
#End Region

#Region "Visibility"
        ''' <summary>
        ''' Computes line of sight from an observer above the first surface point and stores the
        ''' result as runs in visCollection for OnPaint. A point is NFill when a target at the
        ''' target offset above the ground lies above the steepest sight line so far, Fill when it
        ''' does not, and LVV where the surface has no value; consecutive points of one class form a
        ''' run, and each class change closes the run.
        ''' </summary>
        Friend Sub CalculateVisibility(ByRef surface As Profile)
            Try
                Dim col As New Collection
                Dim pList As New List(Of PointF)

                Dim earthCurv As Boolean = My.Settings.VisEarthCurv

                Dim earthVal As Double = 0
                Dim offsetObs As Double = My.Settings.VisObserverOffset
                Dim offsetTarget As Double = My.Settings.VisTargetOffset

                ' The observer stands on the first point raised by the observer offset; slopes
                ' below divide by the station itself, so distances are measured from station 0.
                Dim pObs As profPoint = surface.pointList.Item(0)
                Dim heightObs As Double = pObs.Height + offsetObs


                Dim startVis As Integer = 0

                ' -999999 lies below any real slope, so the first later point with a value sets
                ' the steepest slope.
                Dim oldSlope As Double = -999999
                Dim oldNSlope As Double = -999999
                Dim fillMode As String = String.Empty
                Dim modeV As String = "NFill"

                m_earthRadius = SurfaceLayerTools.getEarthRadius(surface.Name)
                Dim hBack As Double
                Dim hFront As Double
                Dim xBack As Double
                Dim lastHeight As Double
                Dim vObsH As Double
                Dim vObsV As Double
                Dim pLv As PointF
                Dim vsVis As sVisibility
                Dim oVisible, oNvisible As Boolean
                oVisible = False
                oNvisible = False
                For Each point As profPoint In surface.pointList
                    If earthCurv Then
                        earthVal = calculateEarthCurv(point.Station)
                    Else
                        earthVal = 0
                    End If

                    If startVis = 0 Then
                        ' A first point without a value ends the method with visCollection left as
                        ' it was.
                        If point.Height = AppGlobals.NoValueDouble Then Exit Sub
                        hBack = heightObs
                        fillMode = "NFill"
                        oldSlope = -999999
                    Else
                        If point.Height = AppGlobals.NoValueDouble Then
                            hBack = chartPane.chartBase
                            fillMode = "LVV"
                        Else
                            ' With earth curvature on, the ground is lowered by
                            ' calculateEarthCurv(station) before slopes are taken.
                            hFront = point.Height - earthVal

                            ' oldSlope is the ground's slope from the observer, newNSlope the
                            ' target's. Observer height 100 at station 0, target offset 0: ground
                            ' 110 at station 100 gives 0.1 and NFill; ground 115 at 200 gives
                            ' 0.075, not above 0.1, so Fill; ground 140 at 300 gives 0.133 and
                            ' NFill again.
                            oldSlope = (hFront - heightObs) / point.Station
                            hBack = hFront + offsetTarget
                            Dim newNSlope As Double = (hBack - heightObs) / point.Station
                            If newNSlope > oldNSlope Then
                                fillMode = "NFill"
                            Else
                                fillMode = "Fill"
                            End If
                        End If
                    End If

                    ' Target heights can rise above the data, so the stored maximum is widened and
                    ' a later extent refit includes them.
                    If hBack > m_maxHeight Then
                        m_maxHeight = CSng(hBack)
                    End If
                    ' Same class as the previous point: the current run is extended.
                    If fillMode = modeV Then
                        pList.Add(New PointF(point.Station, CSng(hBack)))
                    Else
                        ' Between two valued classes the run ends where the sight line from the
                        ' observer through the steepest point (vObsH, vObsV) crosses the segment
                        ' from the previous point to this one. Entering a gap, the next run starts
                        ' on chartBase at the previous station; leaving one, the gap run ends on
                        ' chartBase at this station and the next run starts without it.
                        If fillMode <> "LVV" And modeV <> "LVV" Then
                            pLv = lineIntersection(0, heightObs, vObsH, vObsV, xBack, lastHeight, point.Station, hBack)
                            pList.Add(pLv)
                        ElseIf modeV <> "LVV" Then
                            pLv = New PointF(CSng(xBack), chartPane.chartBase)
                        ElseIf fillMode <> "LVV" Then
                            pLv = New PointF(point.Station, chartPane.chartBase)
                            pList.Add(pLv)
                            pLv = Nothing
                        End If

                        ' vList holds the sight line of the closed run: observer to steepest point
                        ' for NFill runs, steepest point to the crossing for Fill runs, and empty
                        ' when a gap is involved.
                        vsVis.pList = pList
                        Dim pList2 As New List(Of PointF)
                        If fillMode <> "LVV" And modeV <> "LVV" Then
                            If modeV = "NFill" Then
                                pList2.Add(New PointF(0, CSng(heightObs)))
                                pList2.Add(New PointF(CSng(vObsH), CSng(vObsV)))
                            ElseIf modeV = "Fill" Then
                                pList2.Add(New PointF(CSng(vObsH), CSng(vObsV)))
                                pList2.Add(pLv)
                            End If
                        End If
                        vsVis.vList = pList2
                        vsVis.Description = modeV
                        col.Add(vsVis)

                        pList = New List(Of PointF)
                        ' pLv is PointF.Empty after a gap ends, so the new run then starts at this
                        ' point alone.
                        If pLv <> PointF.Empty Then pList.Add(pLv)
                        pList.Add(New PointF(point.Station, CSng(hBack)))
                    End If

                    modeV = fillMode
                    xBack = point.Station
                    lastHeight = hBack

                    ' The steepest point is updated after classifying, so each point is compared
                    ' only with the points before it.
                    If oldSlope > oldNSlope Then
                        oldNSlope = oldSlope
                        vObsH = point.Station
                        vObsV = hFront
                    End If

                    startVis = startVis + 1
                Next
                ' The run still open after the last point is stored the same way; its sight line
                ' is added only for a Fill run whose crossing has non-zero X and Y.
                Dim visSV As New sVisibility
                visSV.pList = pList
                If fillMode = "Fill" Then
                    If pLv.X <> 0 And pLv.Y <> 0 Then
                        Dim pList2 As New List(Of PointF)
                        pList2.Add(New PointF(CSng(vObsH), CSng(vObsV)))
                        pList2.Add(pLv)
                        visSV.vList = pList2
                    End If
                End If
                visSV.Description = fillMode
                col.Add(visSV)

                ' Replaces earlier results; OnPaint draws the new runs on the refresh below.
                visCollection = col

                ' One shared style for all runs, created on first use and kept afterwards.
                If m_VisSym Is Nothing Then
                    Dim baseline As New BaseLine(StyleParser.GetRandomColor(), 1, True)
                    Dim ptFill As New Fill(StyleParser.GetRandomColor())
                    Dim defaultSymbol As New Symbol(symbolType.Circle, StyleParser.GetRandomColor)
                    defaultSymbol.Size = 4
                    defaultSymbol.Border = New BaseLine(Color.Black, 1, True)
                    defaultSymbol.Fill = New Fill(StyleParser.GetRandomColor, StyleParser.GetRandomColor, 0)
                    defaultSymbol.pointVisible = 7
                    defaultSymbol.labelFont = New Font("Helvetica", 8)
                    defaultSymbol.labelColor = Color.Red
                    defaultSymbol.labelBackground = Color.Azure
                    defaultSymbol.labelBorder = Color.Blue
                    defaultSymbol.labelPrecision = 1
                    defaultSymbol.labelBackDisplay = True
                    defaultSymbol.labelVisible = 7
                    defaultSymbol.Vertical = New BaseLine(Color.Blue, 1, True)
                    defaultSymbol.verticalVisible = 7
                    Dim smbOject As New profileSymbology("Visibility", baseline, ptFill)
                    smbOject.Type = "Visibility"
                    smbOject.symbol = defaultSymbol
                    smbOject.visible = True
                    smbOject.labelPoints = False
                    m_VisSym = smbOject
                End If


                Me.Refresh()

            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":Remove Labels"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the ground drop at distance d as (1 - k) * d² / D, where D is 12740000 times
        ''' m_earthRadius, further multiplied by the radio value when that setting is on, and k is
        ''' the refraction value when refraction is on, else 0. With m_earthRadius 1, k 0.13 and d
        ''' 1000, the drop is 0.87 * 1000000 / 12740000, about 0.068.
        ''' </summary>
        Private Function calculateEarthCurv(ByVal dDistance As Double) As Double
            Dim earthAdjust As Double
            Try
                Dim refraction As Boolean = My.Settings.VisRefraction
                Dim refractionVal As Double = My.Settings.VisRefractionValue
                Dim radio As Boolean = My.Settings.VisRadio
                Dim radioVal As Double = My.Settings.VisRadioValue

                ' A zero radius gives no correction and keeps the division below from dividing by
                ' zero.
                If m_earthRadius = 0 Then
                    earthAdjust = 0
                    Return earthAdjust
                End If

                Dim earthVal As Double = 12740000 * m_earthRadius
                Dim refracVal As Double
                If refraction Then
                    refracVal = refractionVal
                Else
                    refracVal = 0
                End If
                If radio Then earthVal = earthVal * radioVal

                earthAdjust = (1 - refracVal) * dDistance * dDistance / earthVal

                Return earthAdjust

            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":Remove Labels"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Intersects the infinite lines through (x1, y1)-(x2, y2) and (x3, y3)-(x4, y4) by writing
        ''' each as A x + B y = C and solving with Cramer's rule, so the result may lie outside both
        ''' segments. Parallel or coincident lines give det 0 and return (0, 0). Lines through
        ''' (0,0)-(2,2) and (0,2)-(2,0) give det -8 and the point (1, 1).
        ''' </summary>
        Private Function lineIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double) As PointF
            Dim pointR As New PointF
            Try
                Dim pA As Double
                Dim pB As Double
                Dim pC As Double
                Dim pD As Double
                Dim pE As Double
                Dim pF As Double
                Dim det As Double

                pA = y2 - y1
                pB = x1 - x2
                pC = pA * x1 + pB * y1
                pD = y4 - y3
                pE = x3 - x4
                pF = pD * x3 + pE * y3

                det = pA * pE - pD * pB
                If det = 0 Then
                    Return pointR
                End If

                Dim pointD As New PointF

                pointD.X = CSng((pE * pC - pB * pF) / det)
                pointD.Y = CSng((pA * pF - pD * pC) / det)

                Return pointD

            Catch ex As Exception
                Dim msg As String = "Project File Lost Change." + ex.Message + GeoUtilities.ET_GetVerString()
                Dim compoment As String = Me.Name + ":Remove Labels"
                Dim oExcept As Boolean = False
                Dim openedProf As Boolean = LogModule.ET_WriteLogEntry(msg, compoment, oExcept)
                Return pointR
            End Try

        End Function
#End Region
    End Class
End Namespace
