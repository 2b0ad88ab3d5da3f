' Fills single-band output rasters cell by cell from up to four input rasters, either by
' evaluating a parsed expression for each cell or by filling A's no-data cells from a second
' raster or a fixed value. All three functions follow the same path. They read the grid parameters
' of each input, check or align them against A, and acquire the output's raw-pixel cache. They
' then walk the output in blocks of up to 1024 by 1024 cells, reading the matching input blocks
' and writing each finished block back. After the last block they return the cache, call
' ETS_Finalize2 on the dataset, and recalculate band statistics. A cancellable progress dialog is
' shown unless silent mode is requested, and errors are logged with a stage number.
Imports System.Math

Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace SurfaceTools
''' <summary>
''' The module declares no fields. Each call builds its own parser, buffers and dialog; only
''' AppGlobals.GenerationForm persists across calls.
''' </summary>
Module GridCalculator

    '##Summary Calculates the cells of an existing output raster dataset given rasters and an expression
    '##Summary variables A, B, C, D stand for the input rasters in the expression
    '##Summary Requires that rasters have same extent, georeference and cellsizes
    '##Return Return True if successful
    '##Arguments Input A Raster, Input B Raster, Input C Raster, Input D Raster, Output Raster Dataset, Expression, Integer Output, Silent
    Public Function ETG_CalcRasters(ByVal pRA As IRaster, ByVal pRB As IRaster, _
            ByVal pRC As IRaster, ByVal pRD As IRaster, _
            ByVal pRDS As IRasterDataset, ByVal sExpression As String, Optional ByVal bInt As Boolean = False, _
            Optional ByVal bSilent As Boolean = False) As Boolean

        ' Accepts only rasters that share A's spatial reference, cell size, lower-left corner and
        ' row and column counts. Any mismatch is logged and the function returns False without
        ' touching the output. Because of this, one read position serves every input for a block.
        ' The output dataset pRDS must already cover the same grid, since cells are written at the
        ' same column and row indices they are read from.
        Dim pSR As ISpatialReference2 = Nothing, pSR2 As ISpatialReference2 = Nothing
        Dim pSR3 As ISpatialReference2 = Nothing, pSR4 As ISpatialReference2 = Nothing
        Dim pPB As IPixelBlock = Nothing, pPB2 As IPixelBlock = Nothing
        Dim pPB3 As IPixelBlock = Nothing, pPB4 As IPixelBlock = Nothing
        ' iPass records the last stage reached. The Catch block puts it in the log entry, so the
        ' number shows how far the run got before an error.
        Dim iPass As Long = 1
        Dim pEnv As IEnvelope = Nothing, pEnv2 As IEnvelope = Nothing
        Dim pEnv3 As IEnvelope = Nothing, pEnv4 As IEnvelope = Nothing
        Dim pProg2 As IProgressDialog2 = Nothing, pSP As IStepProgressor = Nothing, pTC As ITrackCancel = Nothing
        ' The per-cell loop only assigns Value on these objects and never sets the expression
        ' again, so each evaluation sees the current cell values through the bindings made by
        ' DefineVar.
        Dim pRVar As New muWrapper.ParserVariable, pRVar2 As New muWrapper.ParserVariable
        Dim pRVar3 As New muWrapper.ParserVariable, pRVar4 As New muWrapper.ParserVariable
        Dim pPB3b As IPixelBlock3
        Dim pRBc As IRasterBandCollection
        Dim nCols As Integer, nRows As Integer, dBot As Double, dLeft As Double, dX As Double
        Dim nCols2 As Integer, nRows2 As Integer, dBot2 As Double, dLeft2 As Double, dCellSize2 As Double
        Dim nCols3 As Integer, nRows3 As Integer, dBot3 As Double, dLeft3 As Double, dCellSize3 As Double
        Dim nCols4 As Integer, nRows4 As Integer, dBot4 As Double, dLeft4 As Double, dCellSize4 As Double
        Dim nCellType As rstPixelType, nCellType2 As rstPixelType, nCellType3 As rstPixelType, nCellType4 As rstPixelType
        Dim dNoData As Double, dNoData2 As Double, dNoData3 As Double, dNoData4 As Double
        Dim iPrimeCount As Long, iPrimeTotal As Integer, pPTOrig As IPnt
        Dim ipPrime As IPnt, pRP As IRasterProps, iCol2 As Integer, iRow2 As Integer, iCol As Integer, iRow As Integer
        Dim bProgSuc As Boolean, bSuccess As Boolean, bResize As Boolean
        Dim pProgF As IProgressDialogFactory
        Dim pRPixels As IRawPixels, pOutUnk As stdole.IUnknown
        Dim dVal As Double, ncolsmin As Integer, nrowsmin As Integer
        Dim pRBand As IRasterBand, pRasterStats As IRasterStatistics, dVal2 As Double, dVal3 As Double, dVal4 As Double
        ' bA, bB and bC are set when raster B, C and D respectively is given. bChange stays True
        ' for a cell only while every input checked so far holds data.
        Dim bA As Boolean, bB As Boolean, bC As Boolean, dNDVal As Object, bChange As Boolean
        Dim pPR As IPnt, nc As Integer, nr As Integer
        Dim pDataO As System.Array
        Dim sCurrentExp As String

        Dim pFunc As muWrapper.Parser, dFuncVal As Single
        Dim sFuncErr As String, sFuncWarn As String, sFuncDebug As String, sFuncNew As String

        sFuncErr = "" : sFuncWarn = "" : sFuncDebug = "" : sFuncNew = ""

        Try

            Dim sTempDec As String = ET_GetDecimalSign()
            pFunc = GetParser(sTempDec)

            'Check that grids have same extent, georeference and cellsizes
            bSuccess = ETG_GetGridParamsFromRaster(pRA, pSR, nCellType, dNoData, _
                dX, dLeft, dBot, nCols, nRows, pEnv, 0)
            ' If A's parameters cannot be read, the function returns its default False. From here
            ' on, dX, dLeft, dBot, nCols and nRows from A are the reference that every other input
            ' must match.
            If Not bSuccess Then Exit Function

            ' A is always defined. The 1 is what the trial evaluation below sees before the first
            ' cell is read.
            pFunc.DefineVar("A", pRVar)
            pRVar.Value = 1

            'define variable if optional grid 2 given
            If Not pRB Is Nothing Then
                bSuccess = ETG_GetGridParamsFromRaster(pRB, pSR2, nCellType2, dNoData2, _
                        dCellSize2, dLeft2, dBot2, nCols2, nRows2, pEnv2, 0)
                ' B needs an equal spatial reference and exactly equal cell size, left, bottom,
                ' column count and row count. The Doubles are compared with <>, so even a tiny
                ' difference in origin or cell size rejects the raster.
                If Not ET_CompareSrefs(pSR, pSR2) Then
                    ET_WriteLogEntry("Spatial references not equal", "ETG_CalcRasters", False)
                    Exit Function
                End If
                If dX <> dCellSize2 Or dLeft <> dLeft2 Or dBot <> dBot2 _
                        Or nCols <> nCols2 Or nRows <> nRows2 Then
                    ET_WriteLogEntry("Grid parameters not equal", "ETG_CalcRasters", False)
                    Exit Function
                End If
                ' bA marks that raster B is present. The cell loop reads pPB2 and sets variable B
                ' only when it is True.
                bA = True
                pFunc.DefineVar("B", pRVar2)
                pRVar2.Value = 1
            Else
                bA = False
            End If

            'define variable if optional grid 3 given
            If Not pRC Is Nothing Then
                ' Raster C goes through the same reference and grid checks as B. Its presence is
                ' kept in bB and its value feeds variable C.
                bSuccess = ETG_GetGridParamsFromRaster(pRC, pSR3, nCellType3, dNoData3, _
                        dCellSize3, dLeft3, dBot3, nCols3, nRows3, pEnv3, 0)
                If Not ET_CompareSrefs(pSR, pSR3) Then
                    ET_WriteLogEntry("Spatial references not equal", "ETG_CalcRasters", False)
                    Exit Function
                End If
                If dX <> dCellSize3 Or dLeft <> dLeft3 Or dBot <> dBot3 _
                        Or nCols <> nCols3 Or nRows <> nRows3 Then
                    ET_WriteLogEntry("Grid parameters not equal", "ETG_CalcRasters", False)
                    Exit Function
                End If
                bB = True
                pFunc.DefineVar("C", pRVar3)
                pRVar3.Value = 1
            Else
                bB = False
            End If

            'define variable if optional grid 4 given
            If Not pRD Is Nothing Then
                ' Raster D goes through the same checks. Its presence is kept in bC and its value
                ' feeds variable D.
                bSuccess = ETG_GetGridParamsFromRaster(pRD, pSR4, nCellType4, dNoData4, _
                        dCellSize4, dLeft4, dBot4, nCols4, nRows4, pEnv4, 0)
                If Not ET_CompareSrefs(pSR, pSR4) Then
                    ET_WriteLogEntry("Spatial references not equal", "ETG_CalcRasters", False)
                    Exit Function
                End If
                If dX <> dCellSize4 Or dLeft <> dLeft4 Or dBot <> dBot4 _
                        Or nCols <> nCols4 Or nRows <> nRows4 Then
                    ET_WriteLogEntry("Grid parameters not equal", "ETG_CalcRasters", False)
                    Exit Function
                End If
                bC = True
                pFunc.DefineVar("D", pRVar4)
                pRVar4.Value = 1
            Else
                bC = False
            End If

            pFunc.SetExpr(LCase(sExpression))
            ' The expression is evaluated once right away, with every defined variable at 1. If
            ' that evaluation throws, control goes to Catch before the output cache is acquired.
            sCurrentExp = pFunc.Eval.ToString

            ' Band 0 of the output dataset is opened for raw pixel access. A Nothing result is
            ' logged and ends the function with False.
            pRPixels = ETG_GetRawPixels(pRDS, 0)
            If pRPixels Is Nothing Then
                ET_WriteLogEntry("Error creating RawPixels", "ETG_CalcRasters", False)
                Exit Function
            End If
            ' The cache acquired here is handed back by ReturnCache after the block loops, or in
            ' Finally on an early exit or an error.
            pOutUnk = pRPixels.AcquireCache
            ' The same raw-pixel object is used through IRasterProps to set the output's no-data
            ' value below.
            pRP = pRPixels

            iPass = 2

            ' Unless all given inputs share one cell type, the no-data value is A's, taken as
            ' Single. Absent rasters keep their zero cell type and are not compared.
            If (bA And nCellType <> nCellType2) Or (bB And nCellType <> nCellType3) _
                    Or (bC And nCellType <> nCellType4) Then
                dNDVal = CSng(dNoData)
            ElseIf bInt Then
                ' With integer output, the no-data value is fixed at -32768 whatever A's value is,
                ' and nCellType is switched to PT_SHORT.
                dNDVal = -32768
                nCellType = rstPixelType.PT_SHORT
            Else
                ' Float and double inputs keep A's no-data value as Single, and every other cell
                ' type gets it as Long. A value of -9999 stays -9999 either way, but a fractional
                ' -3.5 becomes -4 under CLng, which rounds halves to even.
                Select Case nCellType
                    Case rstPixelType.PT_FLOAT, rstPixelType.PT_DOUBLE
                        dNDVal = CSng(dNoData)
                    Case Else
                        dNDVal = CLng(dNoData)
                End Select
            End If

            iPass = 3

            pRP.NoDataValue = dNDVal

            iPass = 31

            pPR = New Pnt
            ' Blocks here are always 1024 by 1024 cells, even for small grids. With a 300-column
            ' grid, the single block is still created 1024 wide and the loops fill only its first
            ' 300 columns.
            ncolsmin = 1024 : nrowsmin = 1024

            iPass = 32

            pPTOrig = New Pnt
            pPTOrig.X = ncolsmin : pPTOrig.Y = nrowsmin

            iPass = 33

            ' Ceiling turns a block count with a fraction into the next whole number. For
            ' example, 2500 x 1500 cells give Ceiling(2.44) * Ceiling(1.46) = 3 * 2 = 6 blocks.
            iPrimeTotal = CInt(Ceiling(nCols / ncolsmin) * Ceiling(nRows / nrowsmin))

            'get Progress Bar setup
            System.Windows.Forms.Application.DoEvents()

            If Not bSilent Then
                ' The cancel tracker links the dialog to the loop. The dialog's cancel button
                ' feeds it, and pTC.Continue is polled once per block.
                pTC = New CancelTracker : pTC.CheckTime = 10
                pProgF = New ProgressDialogFactory
                pProg2 = pProgF.Create(pTC, 0)
                With pProg2
                    .CancelEnabled = True : .Description = "Operations: " : .Title = "Calculating..."
                    .Animation = esriProgressAnimationTypes.esriProgressSpiral
                End With
                bProgSuc = True
                pSP = pProg2
                With pSP
                    ' The step range equals the block count, with one Step per block.
                    .MinRange = 0 : .MaxRange = iPrimeTotal : .StepValue = 1
                End With
            End If

            iPass = 4
            iPrimeCount = 0
            ' The outer loop walks row-block origins 0, 1024, 2048 and so on, and the inner loop
            ' does the same for columns. For 2500 columns the column origins are 0, 1024 and 2048.
            For iRow2 = 0 To nRows - 1 Step nrowsmin
                For iCol2 = 0 To nCols - 1 Step ncolsmin
                    ' Progress is updated and cancel is polled before each block's work, so a
                    ' cancel takes effect at the start of the next block, not inside one. Exit For
                    ' leaves only the column loop; the row loop goes on and polls Continue again
                    ' on its next row.
                    If Not bSilent Then
                        pSP.Message = iPrimeCount & " of " & iPrimeTotal & " blocks..."
                        bProgSuc = pTC.Continue()
                        pSP.Step()
                        If Not bProgSuc Then Exit For
                    End If
                    ' nc and nr are the cells of this block that lie inside the grid. At column
                    ' origin 2048 of a 2500-column grid, nc = 2500 - 2048 = 452; otherwise nc is
                    ' 1024.
                    If nCols - iCol2 < ncolsmin Then nc = nCols - iCol2 Else nc = ncolsmin
                    If nRows - iRow2 < nrowsmin Then nr = nRows - iRow2 Else nr = nrowsmin

                    iPass = 41

                    ' A new output block is created for every block. Its band-0 array goes into
                    ' pDataO, which the cell loop fills with SetValue(value, column, row).
                    pPB3b = pRPixels.CreatePixelBlock(pPTOrig)
                    pDataO = pPB3b.PixelData(0)

                    ipPrime = New Pnt
                    ' ipPrime holds the block origin as column, row. Since all inputs share one
                    ' grid, the same position is read from A and from B, C and D.
                    ipPrime.SetCoords(iCol2, iRow2)

                    ' Each input block has the same size as the output block, so cell (iCol, iRow)
                    ' in every block is the same grid cell.
                    pPB = pRA.CreatePixelBlock(pPTOrig)
                    pRA.Read(ipPrime, pPB)
                    If bA Then
                        pPB2 = pRB.CreatePixelBlock(pPTOrig)
                        pRB.Read(ipPrime, pPB2)
                    End If
                    If bB Then
                        pPB3 = pRC.CreatePixelBlock(pPTOrig)
                        pRC.Read(ipPrime, pPB3)
                    End If
                    If bC Then
                        pPB4 = pRD.CreatePixelBlock(pPTOrig)
                        pRD.Read(ipPrime, pPB4)
                    End If

                    iPass = 5
                    For iRow = 0 To nr - 1
                        For iCol = 0 To nc - 1
                            iPass = 51
                            ' ETG_GetPBVal reads band 0 at the cell, given A's no-data value.
                            ' isNodata then decides whether A is missing there.
                            dVal = ETG_GetPBVal(dNoData, pPB, 0, iCol, iRow)
                            iPass = 52
                            ' Inputs are checked in the order A, B, C, D, and the first missing
                            ' one ends the check. Its cell gets dNDVal and bChange turns False, so
                            ' later inputs are not read and the expression is not evaluated. With
                            ' A = 5, B missing and C = 2, the cell gets dNDVal and C's block is
                            ' not consulted.
                            If isNodata(dVal, dNoData) Then
                                If Not bInt Then
                                    pDataO.SetValue(CSng(dNDVal), iCol, iRow)
                                Else
                                    pDataO.SetValue(CLng(dNDVal), iCol, iRow)
                                End If
                                bChange = False
                            Else
                                bChange = True
                                iPass = 53
                                ' Input values are narrowed to Single before they reach the parser
                                ' variables.
                                pRVar.Value = CSng(dVal)
                            End If
                            iPass = 54
                            If bChange Then
                                If bA Then
                                    dVal2 = ETG_GetPBVal(dNoData2, pPB2, 0, iCol, iRow)
                                    If isNodata(dVal2, dNoData2) Then
                                        If Not bInt Then
                                            pDataO.SetValue(CSng(dNDVal), iCol, iRow)
                                        Else
                                            pDataO.SetValue(CLng(dNDVal), iCol, iRow)
                                        End If
                                        bChange = False
                                    Else
                                        bChange = True
                                        pRVar2.Value = CSng(dVal2)
                                    End If
                                End If
                            End If
                            If bChange Then
                                If bB Then
                                    dVal3 = ETG_GetPBVal(dNoData3, pPB3, 0, iCol, iRow)
                                    If isNodata(dVal3, dNoData3) Then
                                        If Not bInt Then
                                            pDataO.SetValue(CSng(dNDVal), iCol, iRow)
                                        Else
                                            pDataO.SetValue(CLng(dNDVal), iCol, iRow)
                                        End If
                                        bChange = False
                                    Else
                                        bChange = True
                                        pRVar3.Value = CSng(dVal3)
                                    End If
                                End If
                            End If
                            If bChange Then
                                If bC Then
                                    dVal4 = ETG_GetPBVal(dNoData4, pPB4, 0, iCol, iRow)
                                    If isNodata(dVal4, dNoData4) Then
                                        If Not bInt Then
                                            pDataO.SetValue(CSng(dNDVal), iCol, iRow)
                                        Else
                                            pDataO.SetValue(CLng(dNDVal), iCol, iRow)
                                        End If
                                        bChange = False
                                    Else
                                        bChange = True
                                        pRVar4.Value = CSng(dVal4)
                                    End If
                                End If
                            End If
                            iPass = 7
                            If bChange Then
                                iPass = 71
                                ' This is reached only when every given input held data at this
                                ' cell. The result of ME_EvalET, given A's no-data value and the
                                ' four message strings, is kept in the Single dFuncVal.
                                dFuncVal = ME_EvalET(pFunc, dNoData, sFuncErr, sFuncWarn, sFuncDebug, sFuncNew)
                                iPass = 72
                                ' The result is stored as Single, or with bInt converted by CLng,
                                ' which rounds halves to even: 2.5 is stored as 2 and 3.5 as 4. A
                                ' result equal to the no-data value is written as it is.
                                If Not bInt Then
                                    pDataO.SetValue(Convert.ToSingle(dFuncVal), iCol, iRow)
                                Else
                                    pDataO.SetValue(CLng(dFuncVal), iCol, iRow)
                                End If
                                iPass = 74
                            End If
                        Next
                    Next

                    ' The finished block is written at the same column and row origin it was read
                    ' from. Assigning pDataO back to PixelData(0) first puts the filled array into
                    ' the block.
                    pPR.X = iCol2 : pPR.Y = iRow2
                    pPB3b.PixelData(0) = pDataO
                    pRPixels.Write(pPR, pPB3b)
                    ' Both references are cleared so the next block starts from a newly created
                    ' block and array.
                    pDataO = Nothing
                    pPB3b = Nothing

                    iPrimeCount = iPrimeCount + 1

                Next
                'reset grid info since last blocks in row may have been smaller
                bResize = False
                ' After each row of blocks, the block size is reset to full width. Its height is
                ' lowered to the rows left from iRow2 when fewer than nrowsmin remain: for 1500
                ' rows at iRow2 = 1024, that gives 1500 - 1024 = 476.
                If pPTOrig.X <> ncolsmin Then pPTOrig.X = ncolsmin : bResize = True
                If nRows - iRow2 < nrowsmin Then
                    pPTOrig.Y = nRows - iRow2 : bResize = True
                End If

                ' When the size changed, a block of the new size is created and its band array is
                ' fetched by reference.
                If bResize Then
                    pPB3b = pRPixels.CreatePixelBlock(pPTOrig)
                    pDataO = pPB3b.PixelDataByRef(0)
                End If
                iPrimeCount = iPrimeCount + 1
            Next

            ' Only with a dialog is bProgSuc consulted. If the run was cancelled, the function
            ' returns False here, before statistics and finalisation. In silent mode
            ' there is no cancel path.
            If Not bSilent Then
                pProg2.HideDialog()
                If Not bProgSuc Then
                    ET_WriteLogEntry("Not enough memory available to process execution. Grid failed", "ETG_CalcRasters", False)
                    Exit Function
                End If
            End If

            ' Here when the loops completed and, with a dialog, were not cancelled; otherwise
            ' Finally returns the cache.
            pRPixels.ReturnCache(pOutUnk)
            ' Clearing pOutUnk after the normal return keeps Finally from returning the same cache
            ' a second time.
            pOutUnk = Nothing

            ' A shared generation form is created on first use and kept in AppGlobals, then
            ' ETS_Finalize2 is called on the output dataset.
            If AppGlobals.GenerationForm Is Nothing Then AppGlobals.GenerationForm = New ETS40_92.STE_GenFR
            bSuccess = AppGlobals.GenerationForm.ETS_Finalize2(CType(pRDS, IRasterDataset2))

            ' Statistics come from band 0 of the output. If the band has none, statistics and a
            ' histogram are computed first; in both cases Recalculate is called afterwards.
            pRBc = pRDS
            pRBand = pRBc.Item(0)
            pRasterStats = pRBand.Statistics
            If pRasterStats Is Nothing Then
                pRBand.ComputeStatsAndHist()
                pRasterStats = pRBand.Statistics
            End If
            pRasterStats.Recalculate()

            ' True is set only here, after finalisation and statistics. Every earlier exit leaves
            ' the default False.
            ETG_CalcRasters = True
        Catch
            'if an error occurs, hide the progress dialog and log the error
            If Not bSilent AndAlso Not pProg2 Is Nothing Then pProg2.HideDialog()
            ' The log source names the function and the iPass stage. For example, "ETG_CalcRasters
            ' 52" means the failure came while testing A's value for no data.
            ET_WriteLogEntry(Err.Description, "ETG_CalcRasters " & CStr(iPass), False)
        Finally
            ' Finally runs on every path, including Exit Function inside Try. It returns the cache
            ' only if it was acquired and not already returned.
            If pRPixels IsNot Nothing AndAlso pOutUnk IsNot Nothing Then pRPixels.ReturnCache(pOutUnk)
            pDataO = Nothing : pSR = Nothing : pPB3b = Nothing : pPB = Nothing : pPB2 = Nothing
            pOutUnk = Nothing : pRPixels = Nothing : pRBc = Nothing : pRBand = Nothing
            pRasterStats = Nothing : pRP = Nothing
        End Try
    End Function

    '##Summary Calculates an output raster given rasters and an expression, creates Raster Dataset object as output
    'variables A, B, C, D stand for the input rasters in the expression, dNodata for the NoData value of raster A
    'rasters with other cellsizes are resampled, the output covers the common extent
    '##Summary Return raster dataset if successful
    '##Arguments Output Directory, Output Name, Output Format, Input A Raster, Input B Raster, Input C Raster, Input D Raster, Expression, Permanent, Integer Output, Silent
    ''' <exclude/>
    Public Function ETG_CalcRastersA(ByVal sDir As String, ByVal sName As String, ByVal sFormat As String, _
            ByVal pRA As IRaster, ByVal pRB As IRaster, ByVal pRC As IRaster, ByVal pRD As IRaster, _
            ByVal sExpression As String, Optional ByVal bPerm As Boolean = False, _
            Optional ByVal bInt As Boolean = False, Optional ByVal bSilent As Boolean = False) As IRasterDataset2

        ' Unlike ETG_CalcRasters, inputs may differ from A in cell size and origin. An input with
        ' another cell size is resampled to A's. Each input's envelope narrows a shared envelope
        ' to the common extent, and a new dataset is created over that extent. Per-input column
        ' and row offsets map output block positions to positions inside each input. The function
        ' returns the new dataset, or Nothing on any failure.
        Dim pSR As ISpatialReference2 = Nothing, pSR2 As ISpatialReference2 = Nothing
        Dim pSR3 As ISpatialReference2 = Nothing, pSR4 As ISpatialReference2 = Nothing
        Dim pPB As IPixelBlock = Nothing, pPB2 As IPixelBlock = Nothing
        Dim pPB3 As IPixelBlock = Nothing, pPB4 As IPixelBlock = Nothing
        Dim iPass As Long = 1
        Dim pEnv As IEnvelope = Nothing, pEnv2 As IEnvelope = Nothing
        Dim pEnv3 As IEnvelope = Nothing, pEnv4 As IEnvelope = Nothing
        Dim pProg2 As IProgressDialog2 = Nothing, pSP As IStepProgressor = Nothing, pTC As ITrackCancel = Nothing
        Dim pRVar As New muWrapper.ParserVariable, pRVar2 As New muWrapper.ParserVariable
        Dim pRVar3 As New muWrapper.ParserVariable, pRVar4 As New muWrapper.ParserVariable
        Dim pRVarNoData As New muWrapper.ParserVariable
        Dim pPB3b As IPixelBlock3, pRBc As IRasterBandCollection
        Dim nCols1 As Integer, nRows1 As Integer, dBot As Double, dLeft As Double, dX As Double
        Dim nCols2 As Integer, nRows2 As Integer, dBot2 As Double, dLeft2 As Double, dCellSize2 As Double
        Dim nCols3 As Integer, nRows3 As Integer, dBot3 As Double, dLeft3 As Double, dCellSize3 As Double
        Dim nCols4 As Integer, nRows4 As Integer, dBot4 As Double, dLeft4 As Double, dCellSize4 As Double
        Dim nCellType As rstPixelType, nCellType2 As rstPixelType, nCellType3 As rstPixelType, nCellType4 As rstPixelType
        Dim dNoData As Double, dNoData2 As Double, dNoData3 As Double, dNoData4 As Double
        Dim dXPrimeOrig As Double, dYPrimeOrig As Double, iPrimeCount As Long, iPrimeTotal As Integer
        Dim pPTOrig As IPnt, ipPrime As IPnt, ipPrime2 As IPnt, ipPrime3 As IPnt, ipPrime4 As IPnt
        Dim pRP As IRasterProps, iCol2 As Integer, iRow2 As Integer, iCol As Integer, iRow As Integer
        Dim bProgSuc As Boolean, bSuccess As Boolean, bResize As Boolean
        Dim pProgF As IProgressDialogFactory
        Dim pRPixels As IRawPixels, pOutUnk As stdole.IUnknown
        Dim dVal As Double, ncolsmin As Integer, nrowsmin As Integer
        Dim pRBand As IRasterBand, pRasterStats As IRasterStatistics, dVal2 As Double, dVal3 As Double, dVal4 As Double
        Dim bA As Boolean, bB As Boolean, bC As Boolean, dNDVal As Object, bChange As Boolean
        Dim pPR As IPnt, nc As Integer, nr As Integer
        Dim pDataO As System.Array, nCMin As Double, nRMin As Double
        Dim pEnvNew As IEnvelope, pPtOrigin As IPoint, nColS As Integer, nRowS As Integer
        ' nCP and nRP hold each input's column and row offset into the common extent. They stay 0
        ' for inputs that are not given.
        Dim nCP1 As Integer, nRP1 As Integer
        Dim nCP2 As Integer = 0, nRP2 As Integer = 0, nCP3 As Integer = 0, nRP3 As Integer = 0
        Dim nCP4 As Integer = 0, nRP4 As Integer = 0
        Dim sCurrentExp As String, pRDS As IRasterDataset2, pRDin As IRasterDataset2

        Dim pFunc As muWrapper.Parser, dFuncVal As Single
        Dim sFuncErr As String, sFuncWarn As String, sFuncDebug As String, sFuncNew As String

        sFuncErr = "" : sFuncWarn = "" : sFuncDebug = "" : sFuncNew = ""

        Try

            Dim sTempDec As String = ET_GetDecimalSign()
            pFunc = GetParser(sTempDec)

            'Check that grids have same extent, georeference and cellsizes
            bSuccess = ETG_GetGridParamsFromRaster(pRA, pSR, nCellType, dNoData, dX, _
                dLeft, dBot, nCols1, nRows1, pEnv, 0)

            If Not bSuccess Then
                ETG_CalcRastersA = Nothing
                Exit Function
            End If

            pFunc.DefineVar("A", pRVar)
            ' dNodata is set once from A and does not change from cell to cell.
            pFunc.DefineVar("dNodata", pRVarNoData)
            pRVarNoData.Value = dNoData
            pRVar.Value = 1
            ' pEnvNew refers to the same envelope object as pEnv, so each Intersect below narrows
            ' it in place. pEnv is not read again after this.
            pEnvNew = pEnv
            'define variable if optional grid 2 given
            If Not pRB Is Nothing Then
                bSuccess = ETG_GetGridParamsFromRaster(pRB, pSR2, nCellType2, dNoData2, _
                        dCellSize2, dLeft2, dBot2, nCols2, nRows2, pEnv2, 0)
                If Not ET_CompareSrefs(pSR, pSR2) Then
                    ET_WriteLogEntry("Spatial references not equal", "ETG_CalcRasters", False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
                ' A different cell size makes ETG_ResampleRaster build a copy at A's cell size dX.
                ' B is then replaced by a full raster over that copy and its parameters are read
                ' again, so the offsets and extent below come from the resampled grid.
                If dX <> dCellSize2 Then
                    'resample
                    pRDin = ETG_ResampleRaster(pRB, dX)
                    If pRDin Is Nothing Then
                        ET_WriteLogEntry("Raster #2 not resampled, check input parameters", "ETG_CalcRasters", False)
                        ETG_CalcRastersA = Nothing
                        Exit Function
                    End If
                    pRB = pRDin.CreateFullRaster
                    bSuccess = ETG_GetGridParamsFromRaster(pRB, pSR2, nCellType2, dNoData2, _
                        dCellSize2, dLeft2, dBot2, nCols2, nRows2, pEnv2, 0)
                End If
                bA = True
                pFunc.DefineVar("B", pRVar2)
                pRVar2.Value = 1
                ' The common extent shrinks to its overlap with B. If the two do not overlap, the
                ' function logs the fact and returns Nothing.
                pEnvNew.Intersect(pEnv2)
                If pEnvNew.IsEmpty Then
                    ET_WriteLogEntry("Input grids are empty", "ETG_CalcRasters", False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
            Else
                bA = False
            End If

            'define variable if optional grid 3 given
            If Not pRC Is Nothing Then
                ' Raster C goes through the same steps as B: reference check, resampling on a
                ' differing cell size, and intersection with the common extent.
                bSuccess = ETG_GetGridParamsFromRaster(pRC, pSR3, nCellType3, dNoData3, _
                        dCellSize3, dLeft3, dBot3, nCols3, nRows3, pEnv3, 0)
                If Not ET_CompareSrefs(pSR, pSR3) Then
                    ET_WriteLogEntry("Spatial references not equal", "ETG_CalcRasters", False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
                If dX <> dCellSize3 Then
                    'resample
                    pRDin = ETG_ResampleRaster(pRC, dX)
                    If pRDin Is Nothing Then
                        ET_WriteLogEntry("Raster #3 not resampled, check input parameters", "ETG_CalcRasters", False)
                        ETG_CalcRastersA = Nothing
                        Exit Function
                    End If
                    pRC = pRDin.CreateFullRaster
                    bSuccess = ETG_GetGridParamsFromRaster(pRC, pSR3, nCellType3, dNoData3, _
                        dCellSize3, dLeft3, dBot3, nCols3, nRows3, pEnv3, 0)
                End If
                bB = True
                pFunc.DefineVar("C", pRVar3)
                pRVar3.Value = 1
                pEnvNew.Intersect(pEnv3)
                If pEnvNew.IsEmpty Then
                    ET_WriteLogEntry("Input grids are empty", "ETG_CalcRasters", False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
            Else
                bB = False
            End If

            'define variable if optional grid 4 given
            If Not pRD Is Nothing Then
                ' Raster D takes the same path, with its presence kept in bC and its value in
                ' variable D.
                bSuccess = ETG_GetGridParamsFromRaster(pRD, pSR4, nCellType4, dNoData4, _
                        dCellSize4, dLeft4, dBot4, nCols4, nRows4, pEnv4, 0)
                If Not ET_CompareSrefs(pSR, pSR4) Then
                    ET_WriteLogEntry("Spatial references not equal", "ETG_CalcRasters", False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
                If dX <> dCellSize4 Then
                    'resample
                    pRDin = ETG_ResampleRaster(pRD, dX)
                    If pRDin Is Nothing Then
                        ET_WriteLogEntry("Raster #3 not resampled, check input parameters", "ETG_CalcRasters", False)
                        ETG_CalcRastersA = Nothing
                        Exit Function
                    End If
                    pRD = pRDin.CreateFullRaster
                    bSuccess = ETG_GetGridParamsFromRaster(pRD, pSR4, nCellType4, dNoData4, _
                        dCellSize4, dLeft4, dBot4, nCols4, nRows4, pEnv4, 0)
                End If
                bC = True
                pFunc.DefineVar("D", pRVar4)
                pRVar4.Value = 1
                pEnvNew.Intersect(pEnv4)
                If pEnvNew.IsEmpty Then
                    ET_WriteLogEntry("Input grids are empty", "ETG_CalcRasters", False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
            Else
                bC = False
            End If

            ' Offsets are measured from the lower-left corner of the common extent. Each input's
            ' left and bottom distance from that corner is passed to ETG_GetOffset together with
            ' A's cell size dX.
            nCMin = pEnvNew.LowerLeft.X
            nRMin = pEnvNew.LowerLeft.Y
            nCP1 = ETG_GetOffset((dLeft - nCMin), dX)
            nRP1 = ETG_GetOffset((dBot - nRMin), dX)
            If bA Then
                nCP2 = ETG_GetOffset((dLeft2 - nCMin), dX)
                nRP2 = ETG_GetOffset((dBot2 - nRMin), dX)
            End If
            If bB Then
                nCP3 = ETG_GetOffset((dLeft3 - nCMin), dX)
                nRP3 = ETG_GetOffset((dBot3 - nRMin), dX)
            End If
            If bC Then
                nCP4 = ETG_GetOffset((dLeft4 - nCMin), dX)
                nRP4 = ETG_GetOffset((dBot4 - nRMin), dX)
            End If

            bSuccess = ETG_GetGridParamsFromEnvelope(pEnvNew, dX, dXPrimeOrig, dYPrimeOrig, _
                                                    nColS, nRowS)
            ' Each row offset, counted from the bottom, becomes the first row to read counted from
            ' the top. With 100 rows, an offset of 10 and a 50-row output, reading starts at row
            ' 100 - 10 - 50 = 40.
            nRP1 = nRows1 - nRP1 - nRowS
            If bA Then nRP2 = nRows2 - nRP2 - nRowS
            If bB Then nRP3 = nRows3 - nRP3 - nRowS
            If bC Then nRP4 = nRows4 - nRP4 - nRowS

            pPtOrigin = New Point
            ' The output origin is the lower-left corner of the common extent. Its size, nColS by
            ' nRowS, comes from ETG_GetGridParamsFromEnvelope with A's cell size.
            pPtOrigin.PutCoords(nCMin, nRMin)

            ' The new dataset always uses PT_DOUBLE cells and A's spatial reference. bPerm is
            ' passed through to ETG_CreateRasterDataset.
            pRDS = ETG_CreateRasterDataset(sDir, sName, sFormat, pPtOrigin, nColS, nRowS, dX, _
                            rstPixelType.PT_DOUBLE, pSR, bPerm, 1)

            pFunc.SetExpr(LCase(sExpression))
            ' As in ETG_CalcRasters, a trial evaluation with the variables at 1 runs before the
            ' cache is acquired, so an expression that throws ends in Catch first.
            sCurrentExp = pFunc.Eval.ToString

            pRPixels = ETG_GetRawPixels(pRDS, 0)
            If pRPixels Is Nothing Then
                ET_WriteLogEntry("Error creating RawPixels", "ETG_CalcRasters", False)
                ETG_CalcRastersA = Nothing
                Exit Function
            End If

            pOutUnk = pRPixels.AcquireCache
            pRP = pRPixels

            iPass = 2

            ' As in ETG_CalcRasters, this first branch is taken when the given inputs differ in
            ' cell type; absent rasters keep their zero cell type and are not compared.
            If (bA And nCellType <> nCellType2) Or (bB And nCellType <> nCellType3) _
                    Or (bC And nCellType <> nCellType4) Then
                dNDVal = CSng(dNoData)
            ElseIf bInt Then
                dNDVal = -32768
                nCellType = rstPixelType.PT_SHORT
            ElseIf nCellType > rstPixelType.PT_SHORT Then
                dNDVal = CSng(dNoData)
            Else
                dNDVal = CLng(dNoData)
            End If

            iPass = 3

            ' The no-data value is set only when the raw-pixel object also exposes IRasterProps.
            If Not pRP Is Nothing Then pRP.NoDataValue = dNDVal

            iPass = 31

            pPR = New Pnt
            ncolsmin = 1024 : nrowsmin = 1024
            ' The block size is clamped to the output, so a block never extends past it.
            If nColS < ncolsmin Then ncolsmin = nColS
            If nRowS < nrowsmin Then nrowsmin = nRowS

            iPass = 32

            pPTOrig = New Pnt
            pPTOrig.X = ncolsmin : pPTOrig.Y = nrowsmin

            iPass = 33

            ' Because the block size is clamped to the output first, a 300 x 200 output gives 1
            ' block. A 3000 x 1024 output gives Ceiling(2.93) * Ceiling(1) = 3 * 1 = 3 blocks.
            iPrimeTotal = CInt(Ceiling(nColS / ncolsmin) * Ceiling(nRowS / nrowsmin))

            'get Progress Bar setup
            System.Windows.Forms.Application.DoEvents()
            If Not bSilent Then
                pTC = New CancelTracker : pTC.CheckTime = 10
                pProgF = New ProgressDialogFactory
                pProg2 = pProgF.Create(pTC, 0)
                With pProg2
                    .CancelEnabled = True : .Description = "Operations: " : .Title = "Calculating..."
                    .Animation = esriProgressAnimationTypes.esriProgressSpiral
                End With
                bProgSuc = True
                pSP = pProg2
                With pSP
                    .MinRange = 0 : .MaxRange = iPrimeTotal : .StepValue = 1
                End With
            End If

            iPass = 4
            iPrimeCount = 0
            For iRow2 = 0 To nRowS - 1 Step nrowsmin
                For iCol2 = 0 To nColS - 1 Step ncolsmin
                    If Not bSilent Then
                        pSP.Message = iPrimeCount & " of " & iPrimeTotal & " blocks..."
                        bProgSuc = pTC.Continue()
                        pSP.Step()
                        If Not bProgSuc Then Exit For
                    End If
                    If nColS - iCol2 < ncolsmin Then nc = nColS - iCol2 Else nc = ncolsmin
                    If nRowS - iRow2 < nrowsmin Then nr = nRowS - iRow2 Else nr = nrowsmin
                    ' Each block is created at exactly nc by nr cells, so the last block in a row
                    ' or column is smaller. With 3000 columns, the third block at origin 2048 is
                    ' 3000 - 2048 = 952 wide.
                    pPTOrig.X = nc : pPTOrig.Y = nr

                    iPass = 41

                    pPB3b = pRPixels.CreatePixelBlock(pPTOrig)
                    pDataO = pPB3b.PixelData(0)

                    ipPrime = New Pnt
                    ' Each input is read at the output block position shifted by that input's
                    ' offsets, so the same iCol, iRow index in every block refers to the same
                    ' ground cell.
                    ipPrime.SetCoords(iCol2 + nCP1, iRow2 + nRP1)

                    pPB = pRA.CreatePixelBlock(pPTOrig)
                    pRA.Read(ipPrime, pPB)
                    If bA Then
                        ipPrime2 = New Pnt
                        ipPrime2.SetCoords(iCol2 + nCP2, iRow2 + nRP2)
                        pPB2 = pRB.CreatePixelBlock(pPTOrig)
                        pRB.Read(ipPrime2, pPB2)
                    End If
                    If bB Then
                        ipPrime3 = New Pnt
                        ipPrime3.SetCoords(iCol2 + nCP3, iRow2 + nRP3)
                        pPB3 = pRC.CreatePixelBlock(pPTOrig)
                        pRC.Read(ipPrime3, pPB3)
                    End If
                    If bC Then
                        ipPrime4 = New Pnt
                        ipPrime4.SetCoords(iCol2 + nCP4, iRow2 + nRP4)
                        pPB4 = pRD.CreatePixelBlock(pPTOrig)
                        pRD.Read(ipPrime4, pPB4)
                    End If

                    iPass = 5
                    For iRow = 0 To nr - 1
                        For iCol = 0 To nc - 1
                            iPass = 51
                            ' The per-cell no-data cascade matches ETG_CalcRasters: A, then B, C
                            ' and D, stopping at the first missing value and writing dNDVal.
                            dVal = ETG_GetPBVal(dNoData, pPB, 0, iCol, iRow)
                            iPass = 52
                            If isNodata(dVal, dNoData) Then
                                If Not bInt Then
                                    pDataO.SetValue(CSng(dNDVal), iCol, iRow)
                                Else
                                    pDataO.SetValue(CLng(dNDVal), iCol, iRow)
                                End If
                                bChange = False
                            Else
                                bChange = True
                                iPass = 53
                                pRVar.Value = CSng(dVal)
                            End If
                            iPass = 54
                            If bChange Then
                                If bA Then
                                    dVal2 = ETG_GetPBVal(dNoData2, pPB2, 0, iCol, iRow)
                                    If isNodata(dVal2, dNoData2) Then
                                        If Not bInt Then
                                            pDataO.SetValue(CSng(dNDVal), iCol, iRow)
                                        Else
                                            pDataO.SetValue(CLng(dNDVal), iCol, iRow)
                                        End If
                                        bChange = False
                                    Else
                                        bChange = True
                                        pRVar2.Value = CSng(dVal2)
                                    End If
                                End If
                            End If
                            If bChange Then
                                If bB Then
                                    dVal3 = ETG_GetPBVal(dNoData3, pPB3, 0, iCol, iRow)
                                    If isNodata(dVal3, dNoData3) Then
                                        If Not bInt Then
                                            pDataO.SetValue(CSng(dNDVal), iCol, iRow)
                                        Else
                                            pDataO.SetValue(CLng(dNDVal), iCol, iRow)
                                        End If
                                        bChange = False
                                    Else
                                        bChange = True
                                        pRVar3.Value = CSng(dVal3)
                                    End If
                                End If
                            End If
                            If bChange Then
                                If bC Then
                                    dVal4 = ETG_GetPBVal(dNoData4, pPB4, 0, iCol, iRow)
                                    If isNodata(dVal4, dNoData4) Then
                                        If Not bInt Then
                                            pDataO.SetValue(CSng(dNDVal), iCol, iRow)
                                        Else
                                            pDataO.SetValue(CLng(dNDVal), iCol, iRow)
                                        End If
                                        bChange = False
                                    Else
                                        bChange = True
                                        pRVar4.Value = CSng(dVal4)
                                    End If
                                End If
                            End If

                            iPass = 7
                            If bChange Then
                                iPass = 71
                                dFuncVal = ME_EvalET(pFunc, dNoData, sFuncErr, sFuncWarn, sFuncDebug, sFuncNew)
                                iPass = 72
                                ' Unlike ETG_CalcRasters, a result equal to A's no-data value is
                                ' written as dNDVal, the value set on the output as no data.
                                If isNodata(dFuncVal, dNoData) Then
                                    If Not bInt Then
                                        pDataO.SetValue(CSng(dNDVal), iCol, iRow)
                                    Else
                                        pDataO.SetValue(CLng(dNDVal), iCol, iRow)
                                    End If
                                Else
                                    ' Without bInt, the Single result goes straight into the
                                    ' output block. With bInt, CLng rounds it, halves to even.
                                    If Not bInt Then
                                        pDataO.SetValue(dFuncVal, iCol, iRow)
                                    Else
                                        pDataO.SetValue(CLng(dFuncVal), iCol, iRow)
                                    End If
                                End If
                                iPass = 74
                            End If

                        Next iCol
                    Next iRow
                    iPass = 75

                    pPR.X = iCol2 : pPR.Y = iRow2
                    pPB3b.PixelData(0) = pDataO
                    pRPixels.Write(pPR, pPB3b)
                    pDataO = Nothing
                    pPB3b = Nothing

                    iPrimeCount = iPrimeCount + 1
                    iPass = 79

                Next iCol2
                iPass = 8
                'reset grid info since last blocks in row may have been smaller
                bResize = False
                If pPTOrig.X <> ncolsmin Then
                    pPTOrig.X = ncolsmin : bResize = True
                End If
                If nRows - iRow2 < nrowsmin Then
                    pPTOrig.Y = nRows - iRow2 : bResize = True
                End If

                If bResize Then
                    pPB3b = pRPixels.CreatePixelBlock(pPTOrig)
                    pDataO = pPB3b.PixelDataByRef(0)
                End If
                iPrimeCount = iPrimeCount + 1
                iPass = 89
            Next iRow2

            iPass = 9
            If Not bSilent Then
                pProg2.HideDialog()
                ' On cancel the function returns Nothing before finalisation and statistics; the
                ' cache is returned in Finally.
                If Not bProgSuc Then
                    ET_WriteLogEntry("Not enough memory available to process execution. Grid failed", "ETG_CalcRasters", False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
            End If

            ' The cache is returned here only after a full, uncancelled run. Clearing pOutUnk
            ' stops Finally from returning it again.
            pRPixels.ReturnCache(pOutUnk)
            pOutUnk = Nothing

            iPass = 91

            If AppGlobals.GenerationForm Is Nothing Then AppGlobals.GenerationForm = New ETS40_92.STE_GenFR
            ' pRDS is already an IRasterDataset2, so it is passed to ETS_Finalize2 without
            ' conversion.
            bSuccess = AppGlobals.GenerationForm.ETS_Finalize2(pRDS)

            iPass = 92
            pRBc = pRDS

            iPass = 93
            pRBand = pRBc.Item(0)

            iPass = 94
            pRasterStats = pRBand.Statistics
            If pRasterStats Is Nothing Then
                pRBand.ComputeStatsAndHist()
                pRasterStats = pRBand.Statistics
            End If
            pRasterStats.Recalculate()

            iPass = 99

            ' The dataset returned is the same object the blocks were written into, with
            ' statistics already recalculated.
            ETG_CalcRastersA = pRDS

        Catch
            'if an error occurs, hide the progress dialog and return Nothing
            If Not bSilent AndAlso Not pProg2 Is Nothing Then pProg2.HideDialog()
            ' The log source carries "cell type" and the iPass number whatever the failing stage
            ' was.
            ET_WriteLogEntry(Err.Description, "ETG_CalcRastersA cell type " & CStr(iPass), False)
            ETG_CalcRastersA = Nothing
        Finally
            ' Finally returns the cache on a cancel, an early exit or an error, as long as it was
            ' acquired and not already returned.
            If pRPixels IsNot Nothing AndAlso pOutUnk IsNot Nothing Then pRPixels.ReturnCache(pOutUnk)
            pDataO = Nothing : pSR = Nothing : pPB3b = Nothing : pPB = Nothing : pPB2 = Nothing
            pOutUnk = Nothing : pRPixels = Nothing : pRBc = Nothing : pRBand = Nothing
            pRasterStats = Nothing : pRP = Nothing
        End Try
    End Function

    '##Summary replaces NoData cells of the input raster with the values of a second raster or with a given value
    '##Summary returns the output raster dataset if successful
    '##Arguments Output Directory, Output Name, Output Format, Input Raster, Replacement Raster, Replacement Value, Permanent, Silent
    ''' <exclude/>
    Public Function ETG_ReplaceNoDataValues(ByVal sDir As String, ByVal sName As String, _
            ByVal sFormat As String, ByVal pRA As IRaster, ByVal pRB As IRaster, _
            ByVal dValue As Double, Optional ByVal bPerm As Boolean = False, _
            Optional ByVal bSilent As Boolean = False) As IRasterDataset2

        ' Builds a new raster over the overlap of A and the optional raster B. Cells where A has
        ' data are copied, converted to the output type. Where A has no data, the cell takes B's
        ' value when B is given, or dValue when it is not. A B cell that is itself no data, or
        ' that does not fit the output type, gives no data. B is resampled to A's cell size when
        ' they differ.
        Dim pSR As ISpatialReference2 = Nothing, pSR2 As ISpatialReference2 = Nothing
        Dim pPB As IPixelBlock = Nothing, pPB2 As IPixelBlock = Nothing
        Dim iPass As Long = 1
        Dim pEnv As IEnvelope = Nothing, pEnv2 As IEnvelope = Nothing
        Dim pProg2 As IProgressDialog2 = Nothing, pSP As IStepProgressor = Nothing, pTC As ITrackCancel = Nothing
        Dim pPB3b As IPixelBlock3, pRBc As IRasterBandCollection
        Dim nCols1 As Integer, nRows1 As Integer, dBot As Double, dLeft As Double, dX As Double
        Dim nCols2 As Integer, nRows2 As Integer, dBot2 As Double, dLeft2 As Double, dCellSize2 As Double
        Dim nCellType As rstPixelType, nCellType2 As rstPixelType, dNoData As Double, dNoData2 As Double
        Dim dXPrimeOrig As Double, dYPrimeOrig As Double, iPrimeCount As Long, iPrimeTotal As Integer
        Dim pPTOrig As IPnt, ipPrime As IPnt, ipPrime2 As IPnt
        Dim pRP As IRasterProps, iCol2 As Integer, iRow2 As Integer, iCol As Integer, iRow As Integer
        Dim bProgSuc As Boolean, bSuccess As Boolean, bResize As Boolean, bB As Boolean
        Dim pProgF As IProgressDialogFactory
        Dim pRPixels As IRawPixels, pOutUnk As stdole.IUnknown
        Dim dVal As Double, dNDVal As Object, pRBand As IRasterBand, pRasterStats As IRasterStatistics
        Dim dVal2 As Double, nc As Integer, nr As Integer
        Dim pPR As IPnt, pPtOrigin As IPoint
        Dim pDataO As System.Array, nCMin As Double, nRMin As Double
        Dim nColS As Integer, nRowS As Integer, nCP1 As Integer, nRP1 As Integer
        Dim nCP2 As Integer = 0, nRP2 As Integer = 0, pRDS As IRasterDataset2
        Dim dNDVal2 As Object, dNDVal3 As Object, pRDin As IRasterDataset2

        Try

            Dim sTempDec As String = ET_GetDecimalSign()

            'Check that grids have same extent, georeference and cellsizes
            bSuccess = ETG_GetGridParamsFromRaster(pRA, pSR, nCellType, dNoData, dX, _
                dLeft, dBot, nCols1, nRows1, pEnv, 0)

            If Not bSuccess Then
                ETG_ReplaceNoDataValues = Nothing : Exit Function
            End If
            ' pEnvNew is the same envelope object as pEnv, so intersecting it with B narrows it in
            ' place.
            Dim pEnvNew As IEnvelope = pEnv
            'use optional grid 2 if given
            If Not pRB Is Nothing Then
                bSuccess = ETG_GetGridParamsFromRaster(pRB, pSR2, nCellType2, dNoData2, _
                        dCellSize2, dLeft2, dBot2, nCols2, nRows2, pEnv2, 0)
                If Not ET_CompareSrefs(pSR, pSR2) Then
                    ET_WriteLogEntry("Spatial references not equal", "ETG_ReplaceNoDataValues", False)
                    ETG_ReplaceNoDataValues = Nothing
                    Exit Function
                End If
                If dX <> dCellSize2 Then
                    'resample
                    pRDin = ETG_ResampleRaster(pRB, dX)
                    If pRDin Is Nothing Then
                        ET_WriteLogEntry("Raster #2 not resampled, check input parameters", "ETG_ReplaceNoDataValues", False)
                        ETG_ReplaceNoDataValues = Nothing
                        Exit Function
                    End If
                    pRB = pRDin.CreateFullRaster
                    bSuccess = ETG_GetGridParamsFromRaster(pRB, pSR2, nCellType2, dNoData2, _
                        dCellSize2, dLeft2, dBot2, nCols2, nRows2, pEnv2, 0)
                End If
                bB = True
                pEnvNew.Intersect(pEnv2)
                If pEnvNew.IsEmpty Then
                    ET_WriteLogEntry("Input grids are empty", "ETG_ReplaceNoDataValues", False)
                    ETG_ReplaceNoDataValues = Nothing
                    Exit Function
                End If
            Else
                bB = False
            End If

            nCMin = pEnvNew.LowerLeft.X
            nRMin = pEnvNew.LowerLeft.Y
            nCP1 = ETG_GetOffset((dLeft - nCMin), dX)
            nRP1 = ETG_GetOffset((dBot - nRMin), dX)
            If bB Then
                nCP2 = ETG_GetOffset((dLeft2 - nCMin), dX)
                nRP2 = ETG_GetOffset((dBot2 - nRMin), dX)
            End If

            bSuccess = ETG_GetGridParamsFromEnvelope(pEnvNew, dX, dXPrimeOrig, dYPrimeOrig, _
                                                    nColS, nRowS)

            ' As in ETG_CalcRastersA, the row offsets become top-based start rows. A with 200
            ' rows, offset 0 and a 120-row output starts reading at row 200 - 0 - 120 = 80.
            nRP1 = nRows1 - nRP1 - nRowS
            If bB Then nRP2 = nRows2 - nRP2 - nRowS

            ' The output cell type follows A's and is widened where needed. Types before PT_USHORT
            ' in the enumeration, and PT_SHORT, become PT_SHORT. PT_USHORT and PT_LONG become
            ' PT_LONG. PT_ULONG and PT_FLOAT become PT_FLOAT, and anything else becomes PT_DOUBLE.
            ' The no-data value and dValue are converted to the matching type: dValue = 2.5 with
            ' PT_SHORT is stored as 2. A value outside the range of that type makes the conversion
            ' throw, ending in Catch.
            If nCellType < rstPixelType.PT_USHORT Or nCellType = rstPixelType.PT_SHORT Then
                dNDVal = CShort(dNoData) : dNDVal2 = CShort(dValue) : nCellType = rstPixelType.PT_SHORT
            ElseIf nCellType = rstPixelType.PT_USHORT Or nCellType = rstPixelType.PT_LONG Then
                dNDVal = CInt(dNoData) : dNDVal2 = CInt(dValue) : nCellType = rstPixelType.PT_LONG
            ElseIf nCellType = rstPixelType.PT_ULONG Or nCellType = rstPixelType.PT_FLOAT Then
                dNDVal = CSng(dNoData) : dNDVal2 = CSng(dValue) : nCellType = rstPixelType.PT_FLOAT
            Else
                dNDVal = CDbl(dNoData) : dNDVal2 = CDbl(dValue) : nCellType = rstPixelType.PT_DOUBLE
            End If

            pPtOrigin = New Point : pPtOrigin.PutCoords(nCMin, nRMin)

            ' The new dataset uses the widened cell type and A's spatial reference.
            pRDS = ETG_CreateRasterDataset(sDir, sName, sFormat, pPtOrigin, nColS, nRowS, dX, _
                            nCellType, pSR, bPerm, 1)

            pRPixels = ETG_GetRawPixels(pRDS, 0)
            If pRPixels Is Nothing Then
                ET_WriteLogEntry("Error creating RawPixels", "ETG_ReplaceNoDataValues", False)
                ETG_ReplaceNoDataValues = Nothing
                Exit Function
            End If

            pOutUnk = pRPixels.AcquireCache
            pRP = pRPixels

            iPass = 2

            iPass = 3

            ' The output's no-data value is A's, in the widened type.
            If Not pRP Is Nothing Then pRP.NoDataValue = dNDVal

            iPass = 31

            pPR = New Pnt
            ' Blocks are at most 1024 cells a side, clamped to the output size.
            Dim ncolsmin As Integer = 1024, nrowsmin As Integer = 1024
            If nColS < ncolsmin Then ncolsmin = nColS
            If nRowS < nrowsmin Then nrowsmin = nRowS

            iPass = 32

            pPTOrig = New Pnt
            pPTOrig.X = ncolsmin : pPTOrig.Y = nrowsmin

            iPass = 33

            ' A 1500 by 800 output gives Ceiling(1500 / 1024) * Ceiling(800 / 800) = 2 * 1 = 2
            ' blocks, since the row size was clamped to 800.
            iPrimeTotal = CInt(Ceiling(nColS / ncolsmin) * Ceiling(nRowS / nrowsmin))

            'get Progress Bar setup
            System.Windows.Forms.Application.DoEvents()

            If Not bSilent Then
                pTC = New CancelTracker : pTC.CheckTime = 10
                pProgF = New ProgressDialogFactory
                pProg2 = pProgF.Create(pTC, 0)
                With pProg2
                    .CancelEnabled = True : .Description = "Operations: " : .Title = "Calculating..."
                    .Animation = esriProgressAnimationTypes.esriProgressSpiral
                End With
                bProgSuc = True
                pSP = pProg2
                With pSP
                    .MinRange = 0 : .MaxRange = iPrimeTotal : .StepValue = 1
                End With
            End If

            iPass = 4
            iPrimeCount = 0
            For iRow2 = 0 To nRowS - 1 Step nrowsmin
                For iCol2 = 0 To nColS - 1 Step ncolsmin
                    If Not bSilent Then
                        pSP.Message = iPrimeCount & " of " & iPrimeTotal & " blocks..."
                        bProgSuc = pTC.Continue()
                        pSP.Step()
                        If Not bProgSuc Then Exit For
                    End If

                    If nColS - iCol2 < ncolsmin Then nc = nColS - iCol2 Else nc = ncolsmin
                    If nRowS - iRow2 < nrowsmin Then nr = nRowS - iRow2 Else nr = nrowsmin
                    ' Edge blocks are sized to the cells that remain, as in ETG_CalcRastersA.
                    pPTOrig.X = nc : pPTOrig.Y = nr

                    iPass = 41

                    pPB3b = pRPixels.CreatePixelBlock(pPTOrig)

                    pDataO = pPB3b.PixelData(0)

                    ipPrime = New Pnt
                    ' A and B are each read at the output block position plus their own offsets.
                    ipPrime.SetCoords(iCol2 + nCP1, iRow2 + nRP1)

                    pPB = pRA.CreatePixelBlock(pPTOrig)
                    pRA.Read(ipPrime, pPB)

                    If bB Then
                        ipPrime2 = New Pnt
                        ipPrime2.SetCoords(iCol2 + nCP2, iRow2 + nRP2)
                        pPB2 = pRB.CreatePixelBlock(pPTOrig)
                        pRB.Read(ipPrime2, pPB2)
                    End If
                    iPass = 5
                    For iRow = 0 To nr - 1
                        For iCol = 0 To nc - 1
                            iPass = 51
                            dVal = ETG_GetPBVal(dNoData, pPB, 0, iCol, iRow)
                            iPass = 52
                            ' A cell with data in A is copied; only A's no-data cells are
                            ' replaced.
                            If isNodata(dVal, dNoData) Then
                                If bB Then
                                    ' B's value is read only for A's no-data cells.
                                    dVal2 = ETG_GetPBVal(dNoData2, pPB2, 0, iCol, iRow)
                                    If nCellType < rstPixelType.PT_USHORT Or nCellType = rstPixelType.PT_SHORT Then
                                        ' B's value must fit the output type before use. A B value
                                        ' of 40000 with PT_SHORT output is outside the Int16
                                        ' range, so the cell gets A's no-data value instead.
                                        If dVal2 >= System.Int16.MinValue And dVal2 <= System.Int16.MaxValue Then
                                            dNDVal2 = CShort(dVal2)
                                        Else
                                            dNDVal2 = dNDVal
                                        End If
                                    ElseIf nCellType = rstPixelType.PT_USHORT Or nCellType = rstPixelType.PT_LONG Then
                                        If dVal2 >= System.Int32.MinValue And dVal2 <= System.Int32.MaxValue Then
                                            dNDVal2 = CInt(dVal2)
                                        Else
                                            dNDVal2 = dNDVal
                                        End If
                                    ElseIf nCellType = rstPixelType.PT_ULONG Or nCellType = rstPixelType.PT_FLOAT Then
                                        If dVal2 >= -System.Single.MaxValue And _
                                                dVal2 <= System.Single.MaxValue Then
                                            dNDVal2 = CSng(dVal2)
                                        Else
                                            dNDVal2 = dNDVal
                                        End If
                                    Else
                                        ' nCellType is already one of the four widened types, so
                                        ' this branch is reached only for PT_DOUBLE. It sets the
                                        ' Double no-data value again and takes B's value
                                        ' unchanged.
                                        dNDVal = CDbl(dNoData)
                                        dNDVal2 = CDbl(dVal2)
                                        nCellType = rstPixelType.PT_DOUBLE
                                    End If
                                    ' The no-data test on B comes after the conversion. A B cell
                                    ' holding B's no-data value therefore gives A's no-data value,
                                    ' whatever the conversion produced.
                                    If isNodata(dVal2, dNoData2) Then
                                        pDataO.SetValue(dNDVal, iCol, iRow)
                                    Else
                                        pDataO.SetValue(dNDVal2, iCol, iRow)
                                    End If
                                Else
                                    ' Without B, every no-data cell of A gets dValue, already
                                    ' converted to the output type.
                                    pDataO.SetValue(dNDVal2, iCol, iRow)
                                End If
                            Else
                                iPass = 55
                                ' A's value is converted to the widened type. CShort and CInt
                                ' round fractional values with halves to even, so 7.5 is stored as
                                ' 8 and 6.5 as 6.
                                If nCellType < rstPixelType.PT_USHORT Or nCellType = rstPixelType.PT_SHORT Then
                                    dNDVal3 = CShort(dVal)
                                ElseIf nCellType = rstPixelType.PT_USHORT Or nCellType = rstPixelType.PT_LONG Then
                                    dNDVal3 = CInt(dVal)
                                ElseIf nCellType = rstPixelType.PT_ULONG Or nCellType = rstPixelType.PT_FLOAT Then
                                    dNDVal3 = CSng(dVal)
                                Else
                                    dNDVal3 = CDbl(dVal)
                                End If
                                iPass = 56
                                pDataO.SetValue(dNDVal3, iCol, iRow)
                                iPass = 57
                            End If
                        Next
                    Next
                    iPass = 7
                    ' The filled array is put back into the block, and the block is written at its
                    ' output origin.
                    pPR.X = iCol2 : pPR.Y = iRow2
                    pPB3b.PixelData(0) = pDataO
                    pRPixels.Write(pPR, pPB3b)
                    pDataO = Nothing
                    pPB3b = Nothing
                    iPrimeCount = iPrimeCount + 1
                Next
                'reset grid info since last blocks in row may have been smaller
                bResize = False
                If pPTOrig.X <> ncolsmin Then
                    pPTOrig.X = ncolsmin : bResize = True
                End If
                If nRows - iRow2 < nrowsmin Then
                    pPTOrig.Y = nRows - iRow2 : bResize = True
                End If
                If bResize Then
                    pPB3b = pRPixels.CreatePixelBlock(pPTOrig)
                    pDataO = pPB3b.PixelDataByRef(0)
                End If
                iPrimeCount = iPrimeCount + 1
            Next

            If Not bSilent Then
                pProg2.HideDialog()
                If Not bProgSuc Then
                    ET_WriteLogEntry("Not enough memory available to process execution. Grid failed", "ETG_ReplaceNoDataValues", False)
                    ETG_ReplaceNoDataValues = Nothing
                    Exit Function
                End If
            End If

            ' The cache is returned here only after a full, uncancelled run. Clearing pOutUnk
            ' keeps Finally from returning it again.
            pRPixels.ReturnCache(pOutUnk)
            pOutUnk = Nothing

            If AppGlobals.GenerationForm Is Nothing Then AppGlobals.GenerationForm = New ETS40_92.STE_GenFR
            bSuccess = AppGlobals.GenerationForm.ETS_Finalize2(pRDS)

            pRBc = pRDS
            pRBand = pRBc.Item(0)
            pRasterStats = pRBand.Statistics
            If pRasterStats Is Nothing Then
                pRBand.ComputeStatsAndHist()
                pRasterStats = pRBand.Statistics
            End If
            pRasterStats.Recalculate()

            ' The dataset is returned only after the cache is returned and statistics are
            ' recalculated. On a cancel or an error the result is Nothing.
            ETG_ReplaceNoDataValues = pRDS

        Catch
            'if an error occurs, hide the progress dialog and return Nothing
            If Not bSilent AndAlso Not pProg2 Is Nothing Then pProg2.HideDialog()
            ET_WriteLogEntry(Err.Description, "ETG_ReplaceNoDataValues " & CStr(iPass), False)
            ETG_ReplaceNoDataValues = Nothing
        Finally
            ' Finally releases the cache on any exit where it is still held, then clears the COM
            ' references used by the function.
            If pRPixels IsNot Nothing AndAlso pOutUnk IsNot Nothing Then pRPixels.ReturnCache(pOutUnk)
            pDataO = Nothing : pSR = Nothing : pPB3b = Nothing : pPB = Nothing : pPB2 = Nothing
            pOutUnk = Nothing : pRPixels = Nothing : pRBc = Nothing : pRBand = Nothing
            pRasterStats = Nothing : pRP = Nothing
        End Try
    End Function

End Module
End Namespace
