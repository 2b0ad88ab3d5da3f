' Exposes a geoprocessing tool that takes a TIN dataset or TIN layer, an output text file and a
' numeric level. It hands them to the core engine's VolumeOfEsriTin routine and writes the
' returned figures as labelled lines to the file. The framework reads the descriptive properties
' and ParameterInfo, calls Validate while values are edited, and calls Execute to run.
' ParameterInfo defines three parameters in a fixed order, and both Validate and Execute address
' them by index 0, 1 and 2, so that order must stay in step. The fields pParameters and pV are
' shared between Validate and Execute, and AppGlobals holds the licensing form and core engine,
' each created on first use.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ETS40_92
Imports SurfaceTools

Namespace FenlaNia

''' <summary>
''' Geoprocessing tool that computes area and volume figures for a TIN input at a given level
''' and writes them to a text result file.
''' </summary>
Public Class ETS_GPVolumeOfEsriTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Last value unpacked in Validate's loop; as a field it keeps the value of the final parameter
    ''' checked after Validate returns.
    ''' </summary>
    Dim pV As IGPValue
    ''' <summary>
    ''' Parameter definitions read by Validate, filled lazily from ParameterInfo on the first
    ''' Validate call. Execute replaces them with the run's parameter values, so a Validate call
    ''' after Execute loops over those values instead.
    ''' </summary>
    Dim pParameters As IArray
    Dim pGPUtilities As GPUtilities

    Public Sub New()
        ' Created once per tool instance and reused for validation, unpacking, existence checks
        ' and opening datasets.
        pGPUtilities = New GPUtilities
    End Sub


    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return StringTable.GetString(17748)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateToolName(41), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 400
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application directory joined directly to a string-table entry;
            ' no separator is inserted here.
            Return My.Application.Info.DirectoryPath & StringTable.GetString(31004)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.GetString(44661)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.GetString(4617)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

#Region "IGPFunction methods"

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' Creates the shared generation form on first call and delegates the check to it; the two path
    ''' strings are passed in and not read afterwards here.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        'checks if a valid license for FenlaNia is available
        ' check license level and if 3D Analyst is available
        If AppGlobals.GenerationForm Is Nothing Then AppGlobals.GenerationForm = New STE_GenFRClass

        Dim str3DPath As String = String.Empty
        Dim strPath As String = String.Empty

        If DirectCast(AppGlobals.GenerationForm, _STE_GenFR).IsLicensed(str3DPath, strPath) Then Return True

        Return False
    End Function

    ' Parameter Info
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' Create the parameter array
                Dim pParameters As IArray
                ' A fresh array and fresh parameter objects are built on every read of this
                ' property.
                pParameters = New ESRI.ArcGIS.esriSystem.Array

                ' Create a parameter variable
                Dim pParameter As IGPParameterEdit
                pParameter = New GPParameter


                ' Add the parameters
                ' Parameter 0
                pParameter.DataType = New DETinType
                ' This assignment replaces the DETinType set just above, so the parameter's data
                ' type ends up as GPTinLayerType while its default value is an empty DETin.
                pParameter.DataType = New GPTinLayerType
                pParameter.Value = New DETin
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = StringTable.GetString(31078)
                pParameter.Enabled = True
                pParameter.Name = StringTable.GetString(31097)
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParameter)

                ' Parameter 1
                pParameter = New GPParameter
                pParameter.DataType = New DEFileType
                pParameter.Value = New DEFile
                ' Declared as output; Execute creates the file when missing and appends to it when
                ' it already exists.
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = StringTable.GetString(44712)
                pParameter.Enabled = True
                pParameter.Name = StringTable.GetString(44745)
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParameter)


                ' Parameter 2 is the level (named cell factor below); Execute reads it as text and
                ' converts it to Double.
                pParameter = New GPParameter
                pParameter.DataType = New GPDoubleType
                pParameter.Value = New GPDouble
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = StringTable.GetString(41786)
                pParameter.Enabled = True
                pParameter.Name = StringTable.GetString(41786)
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParameter)


                ' return the parameters
                Return pParameters
            Catch
                ' Any failure while building the definitions yields Nothing instead of a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    ' Validation
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFC As IFeatureClass = Nothing

        Dim pMessage As IGPMessage
        Dim pReturnMessages As IGPMessages = New GPMessages
        Dim pGPParameter As IGPParameter
        Dim pGpValue As IGPParameter
        Dim strError As String = String.Empty

        Try
            ' Use base function validation
            If pParameters Is Nothing Then
                ' Definitions are built only on the first validation of this instance and then
                ' reused.
                pParameters = IGPFunction_ParameterInfo
            End If

            ' Base validation returns one message per parameter, which the loop below reads and
            ' overrides by the same index i.
            pReturnMessages = pGPUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            ' Both the definitions and paramvalues are indexed by i, so paramvalues needs at least
            ' as many elements as the definitions.
            For i = 0 To pParameters.Count - 1
                pGPParameter = pParameters.Element(i)
                pGpValue = paramvalues.Element(i)
                pV = pGPUtilities.UnpackGPValue(pGpValue)
                pMessage = pReturnMessages.GetMessage(i)

                ' Validate the value
                If Not pV.IsEmpty Then
                    Select Case i
                        Case 0
                            If pGPUtilities.Exists(pV) Then
                                Dim strExtension As String = pV.GetAsText

                                ' When the text contains a particular marker string, it is
                                ' rewritten to a workspace path through WebServiceTypeHelper and
                                ' stored back into the value; the returned message is not checked.
                                If strExtension.Contains(StringTable.GetString(31001)) Then
                                    strExtension = WebServiceTypeHelper.ET_GetWorkspacePath(strExtension)

                                    Dim pGPMessage As IGPMessage = pV.SetAsText(strExtension)
                                End If

                                ' The input passes only when its data type name matches one of the
                                ' two accepted names, the same two Execute branches on; any other
                                ' type gets error code 2 in place of the base message.
                                If pV.DataType.Name = StringTable.GetString(31330) Or pV.DataType.Name = StringTable.GetString(31351) Then
                                    Exit Select
                                    'All is fine
                                End If

                                pReturnMessages.ReplaceError(i, 2, pGPParameter.Name & StringTable.GetString(31362))
                                Exit Select
                            End If
                            Exit Select

                        Case 1
                            ' An existing output file only raises a warning, because Execute
                            ' appends a new block of results to it.
                            If pGPUtilities.Exists(pV) Then
                                pReturnMessages.ReplaceWarning(i, pGPParameter.DisplayName & StringTable.GetString(44762))
                            End If
                    End Select
                End If

            Next i

            Return pReturnMessages
        Catch ex As Exception
            ' Exceptions are reported as an error on the returned messages instead of propagating
            ' to the framework.
            pReturnMessages.AddError(2, StringTable.GetString(31510) & Err.Description & StringTable.GetString(31517))
            Return pReturnMessages
        End Try
    End Function

    ' Execution
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim dMinVal As Double
        Dim dNoDataVol As Double
        Dim dTotVol As Double
        Dim dGridArea As Double
        Dim pTin As ITin = Nothing

        Try
            ' The core engine is created on first use and shared through AppGlobals.
            If AppGlobals.CoreEngine Is Nothing Then AppGlobals.CoreEngine = New ETS40_92.ETS_CoreClass()
            ' get the TIN
            pParameters = paramvalues

            GeoUtilities.ET_CheckDEPaths()

            Dim pGPParameter As IGPParameter = pParameters.Element(0)
            Dim pGPValue As IGPValue = pGPParameter.Value

            ' Values passed as variables are unpacked to their underlying value before their type
            ' and text are read; the same step repeats for each parameter below.
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pGPUtilities.UnpackGPValue(pGPValue)
            End If

            ' Dataset-typed input is opened and used as the TIN only if it exists; a missing
            ' dataset leaves pTin as Nothing.
            If (pGPValue.DataType.Name = StringTable.GetString(31351)) Then
                If pGPUtilities.Exists(pGPValue) Then
                    'Open the TIN dataset
                    Dim pDS As IDataset
                    pDS = pGPUtilities.OpenDataset(pGPValue)
                    pTin = pDS
                End If
            ElseIf (pGPValue.DataType.Name = StringTable.GetString(31330)) Then
                ' Layer-typed input is decoded to its layer, and the TIN is taken from that
                ' layer's dataset.
                Dim pTinLayer As ITinLayer = pGPUtilities.DecodeLayer(pGPValue)
                pTin = pTinLayer.Dataset
            Else
                ' crap has hit the fan...
                message.AddError(2, pGPParameter.Name & StringTable.GetString(31579))
            End If

            pGPParameter = pParameters.Element(1)
            pGPValue = pGPParameter.Value

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pGPUtilities.UnpackGPValue(pGPValue)
            End If

            Dim strOutResultFile As String = pGPValue.GetAsText

            pGPParameter = pParameters.Element(2)
            pGPValue = pGPParameter.Value

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pGPUtilities.UnpackGPValue(pGPValue)
            End If

            ' The level arrives as text and is converted with the current culture, for example
            ' "12.5" becomes 12.5; text that cannot convert throws, and the outer Catch turns that
            ' into an error message.
            Dim dCellFactor As Double = CDbl(pGPValue.GetAsText)

            Dim strMsg As String = String.Empty
            Dim info As System.IO.FileInfo

            LogModule.ET_WriteLogEntry(StringTable.GetString(31887), IGPFunction_DisplayName, True)

            ' When this sum of three entries of RegistryHelper._valueSizes differs from 10, the
            ' tool runs ET_Init, logs, and returns without calculating, writing the file or adding
            ' an error message.
            If 2 * RegistryHelper._valueSizes(5) + RegistryHelper._valueSizes(2) + RegistryHelper._valueSizes(9) <> 10 Then
                Dim bInit As Boolean = GeoUtilities.ET_Init(StringTable.GetString(208))
                LogModule.ET_WriteLogEntry(StringTable.GetString(31898), IGPFunction_DisplayName, True)
                Exit Sub
            End If

            ' The figures come back as minimum Z, maximum Z, volume and surface area, whatever the names.
            Dim bResult As Boolean = DirectCast(AppGlobals.CoreEngine, _ETS_Core).VolumeOfEsriTin(pTin, dCellFactor, dGridArea, dTotVol, dNoDataVol, dMinVal, strMsg)

            If bResult Then
                info = New System.IO.FileInfo(strOutResultFile)
                ' A new file gets one block of six lines and an existing file gets the same block
                ' appended, so repeated runs accumulate blocks in the order level, dTotVol,
                ' dGridArea, dMinVal, dNoDataVol, then a closing line.
                If Not info.Exists Then
                    Dim sW As System.IO.StreamWriter
                    sW = System.IO.File.CreateText(strOutResultFile)

                    Try
                        sW.WriteLine(StringTable.GetString(44900) & CStr(dCellFactor))
                        sW.WriteLine(StringTable.GetString(44915) & CStr(dTotVol))
                        sW.WriteLine(StringTable.GetString(44944) & CStr(dGridArea))
                        sW.WriteLine(StringTable.GetString(44973) & CStr(dMinVal))
                        sW.WriteLine(StringTable.GetString(44998) & CStr(dNoDataVol))
                        sW.WriteLine(StringTable.GetString(45023))
                        ' Close is followed by Dispose in Finally, so the writer is released even
                        ' when a WriteLine throws.
                        sW.Close()

                    Finally
                        If Not sW Is Nothing Then
                            DirectCast(sW, System.IDisposable).Dispose()
                        End If
                    End Try

                    info = New System.IO.FileInfo(strOutResultFile)
                Else
                    Dim sW As System.IO.StreamWriter
                    sW = System.IO.File.AppendText(strOutResultFile)

                    Try
                        sW.WriteLine(StringTable.GetString(44900) & CStr(dCellFactor))
                        sW.WriteLine(StringTable.GetString(44915) & CStr(dTotVol))
                        sW.WriteLine(StringTable.GetString(44944) & CStr(dGridArea))
                        sW.WriteLine(StringTable.GetString(44973) & CStr(dMinVal))
                        sW.WriteLine(StringTable.GetString(44998) & CStr(dNoDataVol))
                        sW.WriteLine(StringTable.GetString(45023))
                        sW.Close()

                    Finally
                        If Not sW Is Nothing Then
                            DirectCast(sW, System.IDisposable).Dispose()
                        End If
                    End Try
                End If


                LogModule.ET_WriteLogEntry(StringTable.GetString(31898), IGPFunction_DisplayName, True)
                LogModule.ET_WriteLogEntry(StringTable.GetString(31965), StringTable.GetString(32034), False)
            Else
                ' On failure the core's strMsg is appended to the error, so its explanation
                ' reaches both the geoprocessing messages and the log.
                message.AddError(2, StringTable.GetString(31913) & IGPFunction_DisplayName & strMsg)
                LogModule.ET_WriteLogEntry(GeoUtilities.ET_GetETSVersion("") & StringTable.GetString(31948) & strMsg, IGPFunction_DisplayName, True)
                LogModule.ET_WriteLogEntry(StringTable.GetString(31965), StringTable.GetString(32034), False)
            End If

        Catch ex As Exception
            ' Any exception during execution ends as a single error carrying the exception's
            ' description.
            message.AddError(2, IGPFunction_DisplayName & StringTable.GetString(32037) & Err.Description)
        End Try

    End Sub

#End Region
End Class

End Namespace
