' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.esriSystem: only the types and members that the
' project calls, written from its callers (see the README). The array, cloning, property sets, the
' cancel tracker and the progress dialog (a plain object that keeps its settings; nothing is shown),
' and unit conversion.

Namespace ESRI.ArcGIS.esriSystem
    Public Interface IArray
        ReadOnly Property Count As Integer
        ReadOnly Property Element(index As Integer) As Object
        Sub Add(unk As Object)
        Sub Insert(index As Integer, unk As Object)
        Sub Remove(index As Integer)
        Sub RemoveAll()
    End Interface
    ''' <summary>An ordered list of objects.</summary>
    Public Class Array
        Implements IArray
        Private ReadOnly m_items As New List(Of Object)
        Public ReadOnly Property Count As Integer Implements IArray.Count
            Get
                Return m_items.Count
            End Get
        End Property
        Public ReadOnly Property Element(index As Integer) As Object Implements IArray.Element
            Get
                Return m_items(index)
            End Get
        End Property
        Public Sub Add(unk As Object) Implements IArray.Add
            m_items.Add(unk)
        End Sub
        Public Sub Insert(index As Integer, unk As Object) Implements IArray.Insert
            m_items.Insert(index, unk)
        End Sub
        Public Sub Remove(index As Integer) Implements IArray.Remove
            m_items.RemoveAt(index)
        End Sub
        Public Sub RemoveAll() Implements IArray.RemoveAll
            m_items.Clear()
        End Sub
    End Class
    Public Class ArrayClass
        Inherits Array
    End Class

    Public Interface IClone
        Function Clone() As IClone
    End Interface
    Public Interface IName
    End Interface

    Public Interface IPropertySet
        Sub SetProperty(name As String, value As Object)
        Function GetProperty(name As String) As Object
    End Interface
    ''' <summary>Named values; names compare without case, as ArcObjects does.</summary>
    Public Class PropertySet
        Implements IPropertySet
        Private ReadOnly m_values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub SetProperty(name As String, value As Object) Implements IPropertySet.SetProperty
            m_values(name) = value
        End Sub
        Public Function GetProperty(name As String) As Object Implements IPropertySet.GetProperty
            Dim v As Object = Nothing
            m_values.TryGetValue(name, v)
            Return v
        End Function
    End Class

    Public Interface ITrackCancel
        Property CheckTime As Integer
        Function [Continue]() As Boolean
        Sub Cancel()
    End Interface
    ''' <summary>Continue is True until Cancel is called.</summary>
    Public Class CancelTracker
        Implements ITrackCancel
        Private m_cancelled As Boolean
        Public Property CheckTime As Integer Implements ITrackCancel.CheckTime
        Public Function [Continue]() As Boolean Implements ITrackCancel.Continue
            Return Not m_cancelled
        End Function
        Public Sub Cancel() Implements ITrackCancel.Cancel
            m_cancelled = True
        End Sub
    End Class

    Public Enum esriProgressAnimationTypes
        esriProgressSpiral = 0
    End Enum
    Public Interface IStepProgressor
        Property MinRange As Integer
        Property MaxRange As Integer
        Property StepValue As Integer
        Property Position As Integer
        Property Message As String
        Sub [Step]()
    End Interface
    Public Interface IProgressDialog2
        Property CancelEnabled As Boolean
        Property Description As String
        Property Title As String
        Property Animation As esriProgressAnimationTypes
        Sub HideDialog()
    End Interface
    ''' <summary>
    ''' A progress dialog as a plain object: it keeps its texts and position and shows nothing.
    ''' </summary>
    Public Class ProgressDialog
        Implements IProgressDialog2, IStepProgressor
        Public Property CancelEnabled As Boolean Implements IProgressDialog2.CancelEnabled
        Public Property Description As String = "" Implements IProgressDialog2.Description
        Public Property Title As String = "" Implements IProgressDialog2.Title
        Public Property Animation As esriProgressAnimationTypes Implements IProgressDialog2.Animation
        ''' <summary>Nothing is shown, so nothing is hidden.</summary>
        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
        End Sub
        Public Property MinRange As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange As Integer = 100 Implements IStepProgressor.MaxRange
        Public Property StepValue As Integer = 1 Implements IStepProgressor.StepValue
        Public Property Position As Integer Implements IStepProgressor.Position
        Public Property Message As String = "" Implements IStepProgressor.Message
        Public Sub [Step]() Implements IStepProgressor.Step
            Position = Math.Min(MaxRange, Position + StepValue)
        End Sub
    End Class
    Public Interface IProgressDialogFactory
        Function Create(trackCancel As ITrackCancel, hWnd As Integer) As IStepProgressor
    End Interface
    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory
        ''' <summary>
        ''' Both arguments are ignored, so the returned dialog is not linked to trackCancel. Here,
        ''' the tracker's Continue turns False only when code calls Cancel. In ArcObjects, the
        ''' dialog's Cancel button stops the tracker it was created with.
        ''' </summary>
        Public Function Create(trackCancel As ITrackCancel, hWnd As Integer) As IStepProgressor Implements IProgressDialogFactory.Create
            Return New ProgressDialog()
        End Function
    End Class

    Public Enum esriUnits
        esriUnknownUnits = 0
        esriInches = 1
        esriPoints = 2
        esriFeet = 3
        esriYards = 4
        esriMiles = 5
        esriNauticalMiles = 6
        esriMillimeters = 7
        esriCentimeters = 8
        esriMeters = 9
        esriKilometers = 10
        esriDecimalDegrees = 11
        esriDecimeters = 12
    End Enum
    Public Interface IUnitConverter
        Function ConvertUnits(dValue As Double, inUnits As esriUnits, outUnits As esriUnits) As Double
    End Interface
    ''' <summary>Converts between the linear units; other units are returned unchanged.</summary>
    Public Class UnitConverterClass
        Implements IUnitConverter
        Private Shared Function Meters(u As esriUnits) As Double
            Select Case u
                Case esriUnits.esriInches : Return 0.0254
                Case esriUnits.esriPoints : Return 0.0254 / 72
                Case esriUnits.esriFeet : Return 0.3048
                Case esriUnits.esriYards : Return 0.9144
                Case esriUnits.esriMiles : Return 1609.344
                Case esriUnits.esriNauticalMiles : Return 1852
                Case esriUnits.esriMillimeters : Return 0.001
                Case esriUnits.esriCentimeters : Return 0.01
                Case esriUnits.esriMeters : Return 1
                Case esriUnits.esriKilometers : Return 1000
                Case esriUnits.esriDecimeters : Return 0.1
                Case Else : Return 0
            End Select
        End Function
        Public Function ConvertUnits(dValue As Double, inUnits As esriUnits, outUnits As esriUnits) As Double Implements IUnitConverter.ConvertUnits
            Dim a As Double = Meters(inUnits), b As Double = Meters(outUnits)
            If a = 0 OrElse b = 0 Then Return dValue
            Return dValue * a / b
        End Function
    End Class
End Namespace
