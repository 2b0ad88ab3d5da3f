' Stand-in for ESRI ArcObjects: feature data as shapefiles read and written with
' NetTopologySuite.IO.Esri.Shapefile (see the README) - workspace factories and workspaces (a folder;
' a *.gdb or *.mdb path is a folder of shapefiles too), feature classes with their fields and
' geometry definition, features, feature buffers, insert and search cursors, query and spatial
' filters. Written from the project's callers. A feature class keeps its rows in memory and
' rewrites its files when rows are stored or flushed.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ShpType = NetTopologySuite.IO.Esri.ShapeType
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf

Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>A factory that opens an existing folder as a workspace of its kind.</summary>
    Public MustInherit Class FolderWorkspaceFactory
        Implements IWorkspaceFactory2
        Protected MustOverride Function OpenFolder(folder As String) As IWorkspace
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If Not Directory.Exists(fileName) Then Throw New DirectoryNotFoundException("Workspace not found: " & fileName)
            Return OpenFolder(fileName)
        End Function
        ''' <summary>
        ''' Open ignores its arguments and always gives Nothing in this stub, and setting it does
        ''' nothing, unlike ArcObjects, where IWorkspaceFactory.Open opens a workspace from its
        ''' connection properties.
        ''' </summary>
        Public Property Open(ParamArray args() As Object) As Object Implements IWorkspaceFactory.Open
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
    End Class
    ''' <summary>A workspace that is a folder.</summary>
    Public MustInherit Class FolderWorkspace
        Implements IWorkspace
        Protected Sub New(folder As String)
            PathName = folder
        End Sub
        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
        ''' <summary>
        ''' DatasetNames ignores its arguments and always gives Nothing in this stub, and setting it
        ''' does nothing, unlike ArcObjects, which returns an enumeration of the workspace's dataset
        ''' names.
        ''' </summary>
        Public Property DatasetNames(ParamArray args() As Object) As Object Implements IWorkspace.DatasetNames
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesFile
    ''' <summary>Opens a folder of shapefiles as a feature workspace.</summary>
    <ProgId("esriDataSourcesFile.ShapefileWorkspaceFactory")>
    Public Class ShapefileWorkspaceFactory
        Inherits Geodatabase.FolderWorkspaceFactory
        Protected Overrides Function OpenFolder(folder As String) As Geodatabase.IWorkspace
            Return New Geodatabase.FeatureWorkspace(folder)
        End Function
    End Class
    Public Class ShapefileWorkspaceFactoryClass
        Inherits ShapefileWorkspaceFactory
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesGDB
    ''' <summary>A file geodatabase (*.gdb): here a folder of shapefiles.</summary>
    <ProgId("esriDataSourcesGDB.FileGDBWorkspaceFactory")>
    Public Class FileGDBWorkspaceFactory
        Inherits DataSourcesFile.ShapefileWorkspaceFactory
    End Class
    ''' <summary>A personal geodatabase (*.mdb): here a folder of shapefiles.</summary>
    <ProgId("esriDataSourcesGDB.AccessWorkspaceFactory")>
    Public Class AccessWorkspaceFactory
        Inherits DataSourcesFile.ShapefileWorkspaceFactory
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>A folder of shapefiles: a feature class's name is its file name, with or without ".shp".</summary>
    Public Class FeatureWorkspace
        Inherits FolderWorkspace
        Implements IFeatureWorkspace, IWorkspace2
        Public Sub New(folder As String)
            MyBase.New(folder)
        End Sub
        Private Function ShpOf(name As String) As String
            Return Path.Combine(PathName, If(name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase), name, name & ".shp"))
        End Function
        Public Function OpenFeatureClass(name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            ' A name with no shapefile behind it gives Nothing in this stub, because
            ' FeatureClass.Open returns Nothing, unlike ArcObjects, whose OpenFeatureClass raises
            ' an error.
            Return FeatureClass.Open(ShpOf(name))
        End Function
        ''' <summary>A new, empty shapefile with the fields given (the shape field's geometry definition gives its type).</summary>
        Public Function CreateFeatureClass(name As String, fields As IFields, CLSID As UID, EXTCLSID As UID, featureType As esriFeatureType,
                                           shapeFieldName As String, configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            ' Only the name and the fields are used here. The CLSID, extension CLSID, feature
            ' type, shape field name and configuration keyword are ignored in this stub, unlike
            ' ArcObjects, which applies them to the new class.
            Return FeatureClass.Create(ShpOf(name), fields)
        End Function
        Public Function NameExists(type As esriDatasetType, name As String) As Boolean Implements IWorkspace2.NameExists
            ' The dataset type is ignored in this stub. Any name with a matching .shp counts,
            ' whereas ArcObjects checks for a dataset of the type asked for.
            Return File.Exists(ShpOf(name))
        End Function
    End Class

    ''' <summary>
    ''' A shapefile as a feature class: FID and Shape, then the dBASE fields; rows in memory, written
    ''' back whole when a row is stored or an insert cursor flushes.
    ''' </summary>
    Public Class FeatureClass
        Implements IFeatureClass, IDataset, IGeoDataset
        Public ReadOnly ShpPath As String
        Private ReadOnly m_fields As Fields
        Private ReadOnly m_shapeType As esriGeometryType
        Friend ReadOnly Rows As New List(Of Feature)
        Private m_nextOid As Integer

        Private Sub New(shp As String, fields As Fields, shapeType As esriGeometryType)
            ShpPath = shp : m_fields = fields : m_shapeType = shapeType
        End Sub
        Private ReadOnly Property Def As GeometryDef
            Get
                Return CType(m_fields.Field(1).GeometryDef, GeometryDef)
            End Get
        End Property

        ''' <summary>The feature class of a shapefile (its .shp path); Nothing when there is none.</summary>
        Public Shared Function Open(shp As String) As FeatureClass
            If Not File.Exists(shp) Then Return Nothing
            If MultiPatchFile.IsMultiPatch(shp) Then Return OpenMultiPatch(shp)
            Using reader = Shapefile.OpenRead(shp)
                Dim st As ShpType = reader.ShapeType
                Dim type As esriGeometryType = If(st.IsPoint(), esriGeometryType.esriGeometryPoint, If(st.IsMultiPoint(), esriGeometryType.esriGeometryMultipoint,
                                                  If(st.IsPolyLine(), esriGeometryType.esriGeometryPolyline, If(st.IsPolygon(), esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryNull))))
                Dim fields As Fields = BaseFields(type, st.HasZ(), st.HasM())
                For Each f As Dbf.Fields.DbfField In reader.Fields
                    fields.AddField(New Field(f.Name, FieldTypeOf(f)) With {.Length = f.Length})
                Next
                Dim fc As New FeatureClass(shp, fields, type)
                Dim deleted As Boolean
                While reader.Read(deleted)
                    If deleted Then Continue While
                    Dim row As Feature = fc.NewRow()
                    row.Shape = NtsGeometry.FromNts(reader.Geometry, st.HasZ())
                    For i As Integer = 0 To reader.Fields.Count - 1
                        row.Values(i + 2) = reader.Fields(i).Value
                    Next
                    fc.Rows.Add(row)
                End While
                Return fc
            End Using
        End Function
        ''' <summary>A multipatch shapefile: the shapes from MultiPatchFile, the attributes from the .dbf.</summary>
        Private Shared Function OpenMultiPatch(shp As String) As FeatureClass
            Dim shapes As List(Of MultiPatch) = MultiPatchFile.Read(shp)
            Using reader As New DbfReader(Path.ChangeExtension(shp, ".dbf"), Text.Encoding.UTF8)
                Dim fields As Fields = BaseFields(esriGeometryType.esriGeometryMultiPatch, True, False)
                For Each f As Dbf.Fields.DbfField In reader.Fields
                    fields.AddField(New Field(f.Name, FieldTypeOf(f)) With {.Length = f.Length})
                Next
                Dim fc As New FeatureClass(shp, fields, esriGeometryType.esriGeometryMultiPatch)
                Dim deleted As Boolean
                For Each shape In shapes
                    If Not reader.Read(deleted) Then Exit For
                    Dim row As Feature = fc.NewRow()
                    row.Shape = shape
                    For i As Integer = 0 To reader.Fields.Count - 1
                        row.Values(i + 2) = reader.Fields(i).Value
                    Next
                    If Not deleted Then fc.Rows.Add(row)
                Next
                Return fc
            End Using
        End Function
        ''' <summary>A new, empty shapefile with the fields given; FID and Shape are kept as the first two.</summary>
        Public Shared Function Create(shp As String, fields As IFields) As FeatureClass
            Dim shape As IField = Nothing
            For i As Integer = 0 To fields.FieldCount - 1
                If fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then shape = fields.Field(i)
            Next
            If shape Is Nothing OrElse shape.GeometryDef Is Nothing Then Throw New ArgumentException("A feature class needs a shape field with its geometry definition.")
            Dim all As Fields = BaseFields(shape.GeometryDef.GeometryType, shape.GeometryDef.HasZ, shape.GeometryDef.HasM)
            For i As Integer = 0 To fields.FieldCount - 1
                Dim f As IField = fields.Field(i)
                If f.Type <> esriFieldType.esriFieldTypeGeometry AndAlso f.Type <> esriFieldType.esriFieldTypeOID AndAlso all.FindField(f.Name) < 0 Then
                    all.AddField(New Field(Left(f.Name, 10), f.Type) With {.Length = If(TypeOf f Is Field, CType(f, Field).Length, 0)})
                End If
            Next
            Dim fc As New FeatureClass(shp, all, shape.GeometryDef.GeometryType)
            fc.Save()
            Return fc
        End Function
        Private Shared Function BaseFields(type As esriGeometryType, hasZ As Boolean, hasM As Boolean) As Fields
            Dim fields As New Fields()
            fields.AddField(New Field("FID", esriFieldType.esriFieldTypeOID))
            fields.AddField(New Field("Shape", esriFieldType.esriFieldTypeGeometry) With {.GeometryDef = New GeometryDef() With {.GeometryType = type, .HasZ = hasZ, .HasM = hasM}})
            Return fields
        End Function
        Private Shared Function FieldTypeOf(f As Dbf.Fields.DbfField) As esriFieldType
            Select Case f.FieldType
                Case DbfType.Numeric : Return If(f.NumericScale > 0, esriFieldType.esriFieldTypeDouble, If(f.Length <= 4, esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger))
                Case DbfType.Float : Return esriFieldType.esriFieldTypeDouble
                Case DbfType.Date : Return esriFieldType.esriFieldTypeDate
                Case Else : Return esriFieldType.esriFieldTypeString
            End Select
        End Function

        ''' <summary>Writes every row to the shapefile (its .shp, .shx and .dbf).</summary>
        Public Sub Save()
            Dim st As ShpType
            Select Case m_shapeType
                Case esriGeometryType.esriGeometryPoint : st = If(Def.HasZ, ShpType.PointZM, ShpType.Point)
                Case esriGeometryType.esriGeometryMultipoint : st = If(Def.HasZ, ShpType.MultiPointZM, ShpType.MultiPoint)
                Case esriGeometryType.esriGeometryPolyline : st = If(Def.HasZ, ShpType.PolyLineZM, ShpType.PolyLine)
                Case Else : st = If(Def.HasZ, ShpType.PolygonZM, ShpType.Polygon)
            End Select
            Dim dbf As New List(Of Dbf.Fields.DbfField)
            For i As Integer = 2 To m_fields.FieldCount - 1
                Dim f As IField = m_fields.Field(i)
                Select Case f.Type
                    Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger : dbf.Add(New Dbf.Fields.DbfNumericInt32Field(f.Name))
                    Case esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble : dbf.Add(New Dbf.Fields.DbfNumericDoubleField(f.Name))
                    Case esriFieldType.esriFieldTypeDate : dbf.Add(New Dbf.Fields.DbfDateField(f.Name, 8))
                    Case Else : dbf.Add(New Dbf.Fields.DbfCharacterField(f.Name, If(CType(f, Field).Length > 0, Math.Min(254, CType(f, Field).Length), 50)))
                End Select
            Next
            If dbf.Count = 0 Then dbf.Add(New Dbf.Fields.DbfNumericInt32Field("Id"))
            If m_shapeType = esriGeometryType.esriGeometryMultiPatch Then
                MultiPatchFile.Write(ShpPath, Rows.Select(Function(r) r.Shape).ToList())
                Using writer As New DbfWriter(Path.ChangeExtension(ShpPath, ".dbf"), dbf, Text.Encoding.UTF8)
                    For Each row In Rows
                        For i As Integer = 0 To dbf.Count - 1
                            Dim v As Object = If(i + 2 < row.Values.Length, row.Values(i + 2), Nothing)
                            writer.Fields(i).Value = If(v Is Nothing OrElse IsDBNull(v), Nothing, ConvertFor(writer.Fields(i), v))
                        Next
                        writer.Write()
                    Next
                End Using
                Return
            End If
            Using writer = Shapefile.OpenWrite(ShpPath, New Shapefiles.Writers.ShapefileWriterOptions(st, dbf.ToArray()))
                For Each row In Rows
                    writer.Geometry = NtsGeometry.ToNts(row.Shape)
                    For i As Integer = 0 To dbf.Count - 1
                        Dim v As Object = If(i + 2 < row.Values.Length, row.Values(i + 2), Nothing)
                        writer.Fields(i).Value = If(v Is Nothing OrElse IsDBNull(v), Nothing, ConvertFor(writer.Fields(i), v))
                    Next
                    writer.Write()
                Next
            End Using
        End Sub
        Private Shared Function ConvertFor(f As Dbf.Fields.DbfField, v As Object) As Object
            If TypeOf f Is Dbf.Fields.DbfNumericInt32Field Then Return CInt(v)
            If TypeOf f Is Dbf.Fields.DbfNumericDoubleField Then Return CDbl(v)
            If TypeOf f Is Dbf.Fields.DbfDateField Then Return CDate(v)
            Return CStr(v)
        End Function

        Friend Function NewRow() As Feature
            m_nextOid += 1
            Return New Feature(Me, m_nextOid - 1, m_fields.FieldCount)
        End Function

        Public ReadOnly Property Fields As IFields Implements IFeatureClass.Fields
            Get
                Return m_fields
            End Get
        End Property
        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return m_shapeType
            End Get
        End Property
        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return "Shape"
            End Get
        End Property
        Public ReadOnly Property FeatureType As esriFeatureType Implements IFeatureClass.FeatureType
            Get
                Return esriFeatureType.esriFTSimple
            End Get
        End Property
        Public ReadOnly Property AliasName As String Implements IFeatureClass.AliasName
            Get
                Return Path.GetFileNameWithoutExtension(ShpPath)
            End Get
        End Property
        Public Function FindField(name As String) As Integer Implements IFeatureClass.FindField
            Return m_fields.FindField(name)
        End Function
        Public Function FeatureCount(filter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            Return Rows.Where(Function(r) Passes(filter, r)).Count()
        End Function
        ''' <summary>The rows that pass the filter (a spatial filter keeps those whose shape meets its geometry).</summary>
        Public Function Search(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            ' The recycling flag is ignored in this stub. Each call gives a snapshot list of the
            ' row objects themselves, so editing a found feature edits the in-memory row. In
            ' ArcObjects, a recycling cursor reuses one feature object across NextFeature calls.
            Return New FeatureCursor(Me, Rows.Where(Function(r) Passes(filter, r)).ToList())
        End Function
        ''' <summary>
        ''' The where clause is never read, so a plain QueryFilter passes every row. A spatial
        ''' filter always tests intersection, whatever its SpatialRel or GeometryField says.
        ''' ArcObjects applies both the where clause and the relation asked for.
        ''' </summary>
        Private Shared Function Passes(filter As IQueryFilter, row As Feature) As Boolean
            Dim sf As ISpatialFilter = TryCast(filter, ISpatialFilter)
            If sf Is Nothing OrElse sf.Geometry Is Nothing OrElse row.Shape Is Nothing Then Return True
            Return NtsGeometry.ToNts(sf.Geometry).Intersects(NtsGeometry.ToNts(row.Shape))
        End Function
        Public Function Insert(useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return New FeatureCursor(Me, New List(Of Feature)) With {.Buffering = useBuffering}
        End Function
        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return New Feature(Me, -1, m_fields.FieldCount)
        End Function

        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim e As New Envelope()
                For Each r In Rows.Where(Function(x) x.Shape IsNot Nothing AndAlso Not x.Shape.IsEmpty)
                    If e.IsEmpty Then e.PutCoords(r.Shape.Envelope.XMin, r.Shape.Envelope.YMin, r.Shape.Envelope.XMax, r.Shape.Envelope.YMax) Else e.Union(r.Shape.Envelope)
                Next
                Return e
            End Get
        End Property
        ''' <summary>
        ''' Every feature class starts with an unknown coordinate system, and no .prj is read or
        ''' written in this stub, unlike ArcObjects, which takes the spatial reference from the
        ''' shapefile's .prj.
        ''' </summary>
        Public Property SpatialReference As ISpatialReference = New UnknownCoordinateSystem() Implements IGeoDataset.SpatialReference
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return New FeatureWorkspace(Path.GetDirectoryName(Path.GetFullPath(ShpPath)))
            End Get
        End Property
        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return AliasName
            End Get
        End Property
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return AliasName
            End Get
        End Property
        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return File.Exists(ShpPath)
        End Function
        ''' <summary>Deletes the shapefile's files (same name, any extension).</summary>
        Public Sub Delete() Implements IDataset.Delete
            For Each ext In {".shp", ".shx", ".dbf", ".prj", ".cpg", ".sbn", ".sbx"}
                File.Delete(Path.ChangeExtension(ShpPath, ext))
            Next
        End Sub
    End Class

    ''' <summary>A row of a feature class, or a buffer for a new one (OID -1 until inserted).</summary>
    Public Class Feature
        Implements IFeature, IFeatureBuffer
        Private ReadOnly m_class As FeatureClass
        Friend Values As Object()
        Friend Sub New(fc As FeatureClass, oid As Integer, fieldCount As Integer)
            m_class = fc : Me.OID = oid
            ReDim Values(fieldCount - 1)
        End Sub
        Public Property OID As Integer Implements IFeature.OID
        Public Property Shape As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
        Public ReadOnly Property ShapeCopy As IGeometry Implements IFeature.ShapeCopy
            Get
                Return If(Shape Is Nothing, Nothing, CType(CType(Shape, IClone).Clone(), IGeometry))
            End Get
        End Property
        ''' <summary>The value of a field by index: the OID, the shape, or an attribute.</summary>
        Public Property Value(index As Integer) As Object Implements IFeature.Value, IFeatureBuffer.Value
            Get
                If index = 0 Then Return OID
                If index = 1 Then Return Shape
                Return Values(index)
            End Get
            Set(v As Object)
                If index = 1 Then Shape = CType(v, IGeometry) Else If index > 1 Then Values(index) = v
            End Set
        End Property
        Public ReadOnly Property Fields As IFields Implements IFeature.Fields
            Get
                Return m_class.Fields
            End Get
        End Property
        Public Sub Store() Implements IFeature.Store
            m_class.Save()
        End Sub
    End Class

    ''' <summary>A cursor over rows found, or an insert cursor adding rows to its class.</summary>
    Public Class FeatureCursor
        Implements IFeatureCursor
        Private ReadOnly m_class As FeatureClass
        Private ReadOnly m_rows As List(Of Feature)
        Private m_pos As Integer
        Friend Buffering As Boolean
        Friend Sub New(fc As FeatureClass, rows As List(Of Feature))
            m_class = fc : m_rows = rows
        End Sub
        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            If m_pos >= m_rows.Count Then Return Nothing
            m_pos += 1
            Return m_rows(m_pos - 1)
        End Function
        ''' <summary>A new row with the buffer's values; written at once unless the cursor buffers (then on Flush).</summary>
        Public Function InsertFeature(buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Dim source As Feature = CType(buffer, Feature)
            Dim row As Feature = m_class.NewRow()
            row.Shape = source.ShapeCopy
            System.Array.Copy(source.Values, row.Values, Math.Min(source.Values.Length, row.Values.Length))
            m_class.Rows.Add(row)
            If Not Buffering Then m_class.Save()
            Return row.OID
        End Function
        Public Sub Flush() Implements IFeatureCursor.Flush
            m_class.Save()
        End Sub
    End Class

    ''' <summary>
    ''' The .shp and .shx of a multipatch shapefile (shape type 31), which NetTopologySuite does not
    ''' read or write: each shape's parts written as outer rings with Z; triangle strips and fans
    ''' read back as one ring per triangle.
    ''' </summary>
    Friend Module MultiPatchFile
        Public Function IsMultiPatch(shp As String) As Boolean
            Using r As New BinaryReader(File.OpenRead(shp))
                r.BaseStream.Position = 32
                Return r.BaseStream.Length >= 100 AndAlso r.ReadInt32() = 31
            End Using
        End Function
        Private Function BigEndian(v As Integer) As Integer
            Dim b As Byte() = BitConverter.GetBytes(v)
            System.Array.Reverse(b)
            Return BitConverter.ToInt32(b, 0)
        End Function

        Public Function Read(shp As String) As List(Of MultiPatch)
            Dim list As New List(Of MultiPatch)
            Using r As New BinaryReader(File.OpenRead(shp))
                r.BaseStream.Position = 100
                While r.BaseStream.Position + 8 <= r.BaseStream.Length
                    r.ReadInt32()
                    Dim size As Long = 2L * BigEndian(r.ReadInt32()), start As Long = r.BaseStream.Position
                    Dim mp As New MultiPatch() With {.ZAware = True}
                    If r.ReadInt32() = 31 Then
                        r.ReadBytes(32)
                        Dim nParts As Integer = r.ReadInt32(), nPoints As Integer = r.ReadInt32()
                        Dim starts = Enumerable.Range(0, nParts).Select(Function(i) r.ReadInt32()).Concat({nPoints}).ToArray()
                        Dim types = Enumerable.Range(0, nParts).Select(Function(i) r.ReadInt32()).ToArray()
                        Dim xy = Enumerable.Range(0, nPoints).Select(Function(i) New Double() {r.ReadDouble(), r.ReadDouble()}).ToArray()
                        r.ReadBytes(16)
                        Dim z = Enumerable.Range(0, nPoints).Select(Function(i) r.ReadDouble()).ToArray()
                        For p As Integer = 0 To nParts - 1
                            Dim pts = Enumerable.Range(starts(p), starts(p + 1) - starts(p)).Select(Function(i) Vtx.Make(xy(i)(0), xy(i)(1), z(i))).ToList()
                            If types(p) <= 1 Then
                                ' A strip or a fan: one closed ring per triangle.
                                For i As Integer = 2 To pts.Count - 1
                                    Dim a As Vtx = If(types(p) = 0, pts(i - 2), pts(0))
                                    mp.Parts.Add(New Ring() With {.Pts = New List(Of Vtx) From {a, pts(i - 1), pts(i), a}})
                                Next
                            Else
                                mp.Parts.Add(New Ring() With {.Pts = pts})
                            End If
                        Next
                    End If
                    list.Add(mp)
                    r.BaseStream.Position = start + size
                End While
            End Using
            Return list
        End Function

        ''' <summary>Writes the shapes (multipatches; any other shape as a null shape) and the index.</summary>
        Public Sub Write(shp As String, shapes As List(Of IGeometry))
            Dim records As New List(Of Byte())
            Dim box As Double() = {Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue, Double.MaxValue, Double.MinValue}
            For Each g In shapes
                Using ms As New MemoryStream(), w As New BinaryWriter(ms)
                    Dim mp As MultiPatch = TryCast(g, MultiPatch)
                    Dim parts = If(mp Is Nothing, New List(Of List(Of Vtx)), mp.Parts.Where(Function(q) q.Pts.Count > 0).Select(Function(q) q.Pts).ToList())
                    Dim all = parts.SelectMany(Function(q) q).ToList()
                    If all.Count = 0 Then
                        w.Write(0)
                    Else
                        Dim zs = all.Select(Function(v) If(Double.IsNaN(v.Z), 0, v.Z)).ToList()
                        w.Write(31)
                        For Each d In {all.Min(Function(v) v.X), all.Min(Function(v) v.Y), all.Max(Function(v) v.X), all.Max(Function(v) v.Y)}
                            w.Write(d)
                        Next
                        w.Write(parts.Count) : w.Write(all.Count)
                        Dim at As Integer = 0
                        For Each q In parts
                            w.Write(at) : at += q.Count
                        Next
                        For Each q In parts
                            w.Write(2)
                        Next
                        For Each v In all
                            w.Write(v.X) : w.Write(v.Y)
                        Next
                        w.Write(zs.Min()) : w.Write(zs.Max())
                        For Each zv In zs
                            w.Write(zv)
                        Next
                        box = {Math.Min(box(0), all.Min(Function(v) v.X)), Math.Min(box(1), all.Min(Function(v) v.Y)), Math.Max(box(2), all.Max(Function(v) v.X)),
                               Math.Max(box(3), all.Max(Function(v) v.Y)), Math.Min(box(4), zs.Min()), Math.Max(box(5), zs.Max())}
                    End If
                    records.Add(ms.ToArray())
                End Using
            Next
            If box(0) > box(2) Then box = New Double(5) {}
            Using shpW As New BinaryWriter(File.Create(shp)), shxW As New BinaryWriter(File.Create(Path.ChangeExtension(shp, ".shx")))
                Header(shpW, 50 + records.Sum(Function(x) 4 + x.Length \ 2), box)
                Header(shxW, 50 + 4 * records.Count, box)
                Dim offset As Integer = 50
                For i As Integer = 0 To records.Count - 1
                    shxW.Write(BigEndian(offset)) : shxW.Write(BigEndian(records(i).Length \ 2))
                    shpW.Write(BigEndian(i + 1)) : shpW.Write(BigEndian(records(i).Length \ 2)) : shpW.Write(records(i))
                    offset += 4 + records(i).Length \ 2
                Next
            End Using
        End Sub
        Private Sub Header(w As BinaryWriter, words As Integer, box As Double())
            w.Write(BigEndian(9994))
            For i As Integer = 1 To 5
                w.Write(0)
            Next
            w.Write(BigEndian(words)) : w.Write(1000) : w.Write(31)
            For Each d In {box(0), box(1), box(2), box(3), box(4), box(5), 0.0, 0.0}
                w.Write(d)
            Next
        End Sub
    End Module

    Public Class QueryFilter
        Implements IQueryFilter
        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
    End Class
    Public Class QueryFilterClass
        Inherits QueryFilter
    End Class
    ''' <summary>A filter keeping the features whose shapes meet its geometry.</summary>
    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField As String = "Shape" Implements ISpatialFilter.GeometryField
        ''' <summary>
        ''' SpatialRel is stored but never consulted in this stub. Search and FeatureCount always
        ''' test intersection, unlike ArcObjects, which honours the relation set.
        ''' </summary>
        Public Property SpatialRel As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
        ''' <summary>
        ''' OutputSpatialReference ignores its arguments and always gives Nothing in this stub, and
        ''' setting it does nothing, unlike ArcObjects, which keeps the spatial reference set for a
        ''' field and projects output shapes into it.
        ''' </summary>
        Public Property OutputSpatialReference(ParamArray args() As Object) As Object Implements ISpatialFilter.OutputSpatialReference
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
    End Class
    Public Class SpatialFilterClass
        Inherits SpatialFilter
    End Class
End Namespace
