' A typed DataSet that holds one table, "Project", with an integer ProjectID column and a string
' ProjectName column, and nests its typed table, row, event-args and delegate types. The
' constructor builds the table through InitClass and InitClassBase and caches it in tableProject.
' Whenever the table set may have been replaced (clone, XML read, deserialization or a table
' removal), InitVars re-reads that field by table name. ProjectDataTable caches its two DataColumn
' fields the same way, and ProjectRow reads and writes values through those cached columns, so
' they must be bound before typed row access. Row change notifications from the base DataTable are
' re-raised as typed ProjectRow events.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml


<Serializable()>  _
Public Class vwProjectByNameDataSet
    Inherits DataSet

    ''' <summary>
    ''' Cached reference to the table named "Project" in Tables; it is re-fetched by InitVars
    ''' because clone, XML read and table removal can leave it pointing at a table that is no longer
    ''' in the collection.
    ''' </summary>
    Private tableProject As ProjectDataTable

    ''' <summary>
    ''' Starts as IncludeSchema; the overriding property below only stores and returns this value.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Project() As ProjectDataTable
        Get
            Return Me.tableProject
        End Get
    End Property


    ''' <summary>
    ''' BeginInit and EndInit bracket the schema build. The handlers are attached only after the
    ''' table exists, and from then on removing a table or relation re-runs InitVars.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub


    ''' <summary>
    ''' Overridden so the mode is kept in this instance's own field rather than in the base class.
    ''' </summary>
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property


    ''' <summary>
    ''' Shadowed only to hide the collection from designer serialization; it returns the base
    ''' collection unchanged.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property


    ''' <summary>
    ''' Shadowed only to hide the collection from designer serialization; it returns the base
    ''' collection unchanged.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property


    ''' <summary>
    ''' Shadowed only to attach DefaultValue(True); reads and writes pass straight through to the
    ''' base property.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(value As Boolean)
            MyBase.EnforceConstraints = value
        End Set
    End Property


    ''' <summary>
    ''' Rebuilds only the schema through InitClassBase; the extended properties that InitClass adds
    ''' are not set on this path.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClassBase()
        Me.EndInit()
    End Sub


    ''' <summary>
    ''' InitVars re-reads the table and its columns from the clone's own collections, so typed
    ''' accessors on the copy use the copy's objects.
    ''' </summary>
    Public Overrides Function Clone() As System.Data.DataSet
        Dim cln = DirectCast(MyBase.Clone(), vwProjectByNameDataSet)
        cln.InitVars()

        Return cln
    End Function


    ''' <summary>
    ''' Returning False keeps designer serialization from writing the tables; the schema is rebuilt
    ''' by the constructor instead.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function


    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Found by the component model's ShouldSerialize naming convention through reflection, so it
    ''' is private yet still consulted.
    ''' </summary>
    Private Function ShouldSerializeProject() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' There are two paths. With an inline schema, the XML is read into an untyped DataSet and its
    ''' Project table is re-created as a ProjectDataTable. Dataset settings are copied, and Merge
    ''' brings columns and rows across. Otherwise the XML is read straight into this instance's
    ''' existing schema.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(reader As System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset empties this instance first. If the incoming XML has no Project table, none is
            ' re-added and InitVars leaves tableProject as Nothing.
            Me.Reset()
            Dim ds As New System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("Project")) Is Nothing) Then
                ' The copy constructor copies only table-level settings; the columns and rows
                ' arrive through the Merge below.
                MyBase.Tables.Add(New ProjectDataTable(ds.Tables("Project")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add lets Merge create the columns that the freshly wrapped table
            ' lacks, and False means existing changes are not preserved over incoming ones.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' This path clears the extended properties first, so those set by InitClass are
            ' dropped after the read.
            Me.ExtendedProperties.Clear()
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub


    ''' <summary>
    ''' Serializes this instance's schema to memory and parses it back into an XmlSchema object for
    ''' the XML serialization infrastructure.
    ''' </summary>
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As New System.IO.MemoryStream()
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' Rewinds to the start; without this, XmlSchema.Read would begin at the end of the written
        ' stream and find nothing.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function


    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub


    ''' <summary>
    ''' Passing initTable False rebinds only the table field and skips the table's column fields.
    ''' The binary deserialization constructor uses this because the table's own deserialization
    ''' constructor already calls its InitVars.
    ''' </summary>
    Friend Overloads Sub InitVars(initTable As Boolean)
        Me.tableProject = CType(MyBase.Tables("Project"), ProjectDataTable)
        If (initTable = True) Then
            If (Not (Me.tableProject) Is Nothing) Then
                Me.tableProject.InitVars()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only removals trigger a rebind. For example, after Tables.Remove("Project") the lookup finds
    ''' nothing and tableProject becomes Nothing. Adds are ignored.
    ''' </summary>
    Private Sub SchemaChanged(sender As Object, e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub


    ''' <summary>
    ''' Builds a throwaway instance to obtain its schema, adds that schema to the set, and returns a
    ''' complex type whose sequence accepts any element in this dataset's namespace.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As New vwProjectByNameDataSet()
        Dim type As New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As New System.Xml.Schema.XmlSchemaSequence()
        xs.Add(ds.GetSchemaSerializable)
        Dim any1 As New System.Xml.Schema.XmlSchemaAny()
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function


    ''' <summary>
    ''' Passing False tells the base constructor not to build the schema itself, leaving schema and
    ''' data loading to this constructor.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context, False)
        ' For binary payloads the base has already restored the tables, so only the cached fields
        ' and the removal handlers need setting up.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' Non-binary payloads carry the schema as an XML string under the "XmlSchema" entry.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As New System.Data.DataSet()
            ' Same wrap-and-merge sequence as ReadXmlSerializable, applied to the schema alone;
            ' rows are loaded afterwards.
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("Project")) Is Nothing) Then
                MyBase.Tables.Add(New ProjectDataTable(ds.Tables("Project")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the row data after the schema is in place, since the rows need matching columns to
        ' land in.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub


    ''' <summary>
    ''' Attaches descriptive string metadata to the dataset. PropertyCollection.Add throws on a
    ''' duplicate key, so running this twice on one instance would fail.
    ''' </summary>
    Private Sub InitClass()
        Me.InitClassBase()
        Me.ExtendedProperties.Add("DataAdapterName", "vwProjectByNameDataAdapter")
        Me.ExtendedProperties.Add("BigImage", " ")
        Me.ExtendedProperties.Add("SmallImage", " ")
        Me.ExtendedProperties.Add("Image", " ")
        Me.ExtendedProperties.Add("Deklarit.PermissionBaseId", "2016")
        Me.ExtendedProperties.Add("DataSetName", "vwProjectByNameDataSet")
        Me.ExtendedProperties.Add("DataAdapterInterfaceName", "IvwProjectByNameDataAdapter")
        Me.ExtendedProperties.Add("ObjectName", "vwProjectByName")
        Me.ExtendedProperties.Add("ObjectDescription", "vwProjectByName")
        Me.ExtendedProperties.Add("ObjectType", "DataProvider")
        Me.ExtendedProperties.Add("ObjectPath", "\DataProviders")
        Me.ExtendedProperties.Add("NameSpace", "SampleTrackingSystemDK")
        Me.ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")
        Me.ExtendedProperties.Add("CachePriority", "Medium")
        Me.ExtendedProperties.Add("DefaultBusinessComponent", "Project")
        Me.ExtendedProperties.Add("Deklarit.BCForNewOption", "")
        Me.ExtendedProperties.Add("Deklarit.DescriptionAttribute", "")
        Me.ExtendedProperties.Add("Deklarit.LowCardinality", "False")
    End Sub


    ''' <summary>
    ''' The table name set by ProjectDataTable's constructor must match the "Project" name that
    ''' InitVars, ReadXmlSerializable and the deserialization constructor look up.
    ''' </summary>
    Private Sub InitClassBase()
        Me.DataSetName = "vwProjectByNameDataSet"
        Me.Namespace = "http://www.tempuri.org/vwProjectByName"
        Me.tableProject = New ProjectDataTable()
        MyBase.Tables.Add(Me.tableProject)
    End Sub


    ''' <summary>
    ''' Typed table whose rows are always created as ProjectRow, with typed add, remove, index and
    ''' change events.
    ''' </summary>
    <Serializable()> _
    Public Class ProjectDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Set by InitClass when the table is built, and re-bound by InitVars after clone or
        ''' deserialization.
        ''' </summary>
        Private columnProjectID As DataColumn

        Private columnProjectName As DataColumn

        Public Sub New()
            MyBase.New()
            Me.TableName = "Project"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies a setting only where the source table differs from its own DataSet, so values
        ''' inherited from the dataset stay inherited. The source table must belong to a DataSet, or
        ''' table.DataSet throws.
        ''' </summary>
        Friend Sub New(table As DataTable)
            MyBase.New(table.TableName)
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by culture name through ToString.
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub


        ''' <summary>
        ''' Browsable(False) hides the row count from property grids.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property


        ''' <summary>
        ''' DirectCast relies on every row being a ProjectRow; an out-of-range index throws from the
        ''' Rows collection.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Integer) As ProjectRow
            Get
                Return DirectCast(Me.Rows(index), ProjectRow)
            End Get
        End Property


        Public Event ProjectRowChanged As ProjectRowChangeEventHandler

        Public Event ProjectRowChanging As ProjectRowChangeEventHandler

        Public Event ProjectRowDeleted As ProjectRowChangeEventHandler

        Public Event ProjectRowDeleting As ProjectRowChangeEventHandler

        ''' <summary>
        ''' Lets the table be used directly in For Each; each item is a ProjectRow typed as Object.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function


        ''' <summary>
        ''' Rebinds the clone's cached column fields to the clone's own columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln = DirectCast(MyBase.Clone(), ProjectDataTable)
            cln.InitVars()
            Return cln
        End Function


        Public Sub AddProjectRow(row As ProjectRow)
            Me.Rows.Add(row)
        End Sub


        ''' <summary>
        ''' The returned row is detached, and both columns start as DBNull until set; it joins the
        ''' table only through AddProjectRow.
        ''' </summary>
        Public Function NewProjectRow() As ProjectRow
            Return DirectCast(Me.NewRow, ProjectRow)
        End Function


        ''' <summary>
        ''' Every row that NewRow builds is a ProjectRow; the DirectCasts in Item, NewProjectRow and
        ''' the event overrides rely on this.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New ProjectRow(builder)
        End Function


        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ProjectRow)
        End Function


        Public Sub RemoveProjectRow(row As ProjectRow)
            Me.Rows.Remove(row)
        End Sub


        ''' <summary>
        ''' Describes the table for XML schema import. Any number of inline-schema elements may
        ''' appear, followed by exactly one diffgram element, both processed laxly. Fixed attributes
        ''' record the namespace and the typed table's name.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
            Dim type As New System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As New System.Xml.Schema.XmlSchemaSequence()
            Dim ds As New vwProjectByNameDataSet()
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As New System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As New System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            ' MaxOccurs is left at its default of 1, so exactly one diffgram element is expected.
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As New System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As New System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "ProjectDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        ''' <summary>
        ''' The base restores the columns, and InitVars then points the cached column fields at
        ''' them.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property ProjectIDColumn() As DataColumn
            Get
                Return Me.columnProjectID
            End Get
        End Property

        Public ReadOnly Property ProjectNameColumn() As DataColumn
            Get
                Return Me.columnProjectName
            End Get
        End Property


        ''' <summary>
        ''' The value array follows column order, ProjectID then ProjectName. For example,
        ''' AddProjectRow(7, "Alpha") sets ItemArray {7, "Alpha"}. A name longer than 50 characters
        ''' is rejected by the column's MaxLength.
        ''' </summary>
        Public Function AddProjectRow(projectID As Integer, projectName As String) As ProjectRow
            Dim rowProjectRow As ProjectRow = DirectCast(Me.NewRow, ProjectRow)
            Dim columnValuesArray() As Object = New Object() {projectID, projectName}
            rowProjectRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowProjectRow)
            Return rowProjectRow
        End Function

        ''' <summary>
        ''' Looks the columns up by name; a missing column leaves its field Nothing, and typed row
        ''' access through it then fails.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnProjectID = MyBase.Columns("ProjectID")
            Me.columnProjectName = MyBase.Columns("ProjectName")
        End Sub


        ''' <summary>
        ''' Column add order fixes ItemArray order for AddProjectRow. "ReadOnly" and "AllowDBNulls"
        ''' are only string metadata here; the DataColumn ReadOnly and AllowDBNull settings are left
        ''' unchanged, so the columns still accept writes and nulls.
        ''' </summary>
        Public Sub InitClass()
            Me.columnProjectID = New DataColumn("ProjectID", GetType(System.Int32), "", System.Data.MappingType.Element)
            Me.columnProjectID.Caption = "Project ID"
            ' DBNull default means a new row's ProjectID getter throws StrongTypingException until
            ' a value is assigned.
            Me.columnProjectID.DefaultValue = System.Convert.DBNull
            Me.columnProjectID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnProjectID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnProjectID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnProjectID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnProjectID.ExtendedProperties.Add("IsKey", "false")
            Me.columnProjectID.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnProjectID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnProjectID.ExtendedProperties.Add("Description", "Project ID")
            Me.columnProjectID.ExtendedProperties.Add("Length", "5")
            Me.columnProjectID.ExtendedProperties.Add("Decimals", "0")
            Me.columnProjectID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnProjectID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnProjectID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnProjectID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnProjectID.ExtendedProperties.Add("Deklarit.InternalName", "ProjectID")
            MyBase.Columns.Add(Me.columnProjectID)
            Me.columnProjectName = New DataColumn("ProjectName", GetType(System.String), "", System.Data.MappingType.Element)
            Me.columnProjectName.Caption = "Project Name"
            ' Enforced by the DataColumn, so longer strings throw when assigned.
            Me.columnProjectName.MaxLength = 50
            Me.columnProjectName.DefaultValue = System.Convert.DBNull
            Me.columnProjectName.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnProjectName.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnProjectName.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnProjectName.ExtendedProperties.Add("IsKey", "false")
            Me.columnProjectName.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnProjectName.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnProjectName.ExtendedProperties.Add("Description", "Project Name")
            Me.columnProjectName.ExtendedProperties.Add("Length", "50")
            Me.columnProjectName.ExtendedProperties.Add("Decimals", "0")
            Me.columnProjectName.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnProjectName.ExtendedProperties.Add("IsInReader", "true")
            Me.columnProjectName.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnProjectName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnProjectName.ExtendedProperties.Add("Deklarit.InternalName", "ProjectName")
            MyBase.Columns.Add(Me.columnProjectName)

            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "vwProjectByName")
            Me.ExtendedProperties.Add("Description", "Project")
            Me.ExtendedProperties.Add("HasOrder", "false")
            Me.ExtendedProperties.Add("OrderAttributes", "")
            Me.ExtendedProperties.Add("Deklarit.NumberOfRows", "0")
        End Sub

        ''' <summary>
        ''' The base handler runs first, then the same change is re-raised with the row cast to
        ''' ProjectRow.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent ProjectRowChanged(Me, New ProjectRowChangeEvent(DirectCast(e.Row, ProjectRow), e.Action))
        End Sub

        ''' <summary>
        ''' The base handler runs first, then the same pending change is re-raised with the row cast
        ''' to ProjectRow.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent ProjectRowChanging(Me, New ProjectRowChangeEvent(DirectCast(e.Row, ProjectRow), e.Action))
        End Sub


        ''' <summary>
        ''' The base handler runs first, then the same deletion is re-raised with the row cast to
        ''' ProjectRow.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent ProjectRowDeleted(Me, New ProjectRowChangeEvent(DirectCast(e.Row, ProjectRow), e.Action))
        End Sub

        ''' <summary>
        ''' The base handler runs first, then the same pending deletion is re-raised with the row
        ''' cast to ProjectRow.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent ProjectRowDeleting(Me, New ProjectRowChangeEvent(DirectCast(e.Row, ProjectRow), e.Action))
        End Sub

    End Class


    ''' <summary>
    ''' Typed row exposing the two columns as properties, through columns cached on its owning
    ''' table.
    ''' </summary>
    Public Class ProjectRow
        Inherits DataRow

        ''' <summary>
        ''' Taken from Me.Table at construction, so it refers to the table that built the row.
        ''' </summary>
        Private tableProject As ProjectDataTable

        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableProject = DirectCast(Me.Table, ProjectDataTable)
        End Sub


        ''' <summary>
        ''' A DBNull value fails the cast to Integer with InvalidCastException, which is rethrown as
        ''' StrongTypingException. Callers check IsProjectIDNull first.
        ''' </summary>
        Public Property ProjectID() As Integer
            Get
                Try
                    Return CType(Me(Me.tableProject.ProjectIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value ProjectID because it is DBNull.", e)
                End Try
            End Get
            Set(value As Integer)
                ' Goes through the DataRow indexer, so column checks and row change events apply.
                Me(Me.tableProject.ProjectIDColumn) = value
            End Set
        End Property


        Public Function IsProjectIDNull() As Boolean
            Return Me.IsNull(Me.tableProject.ProjectIDColumn)
        End Function


        Public Sub SetProjectIDNull()
            Me(Me.tableProject.ProjectIDColumn) = System.Convert.DBNull
        End Sub


        ''' <summary>
        ''' Reading a DBNull name throws StrongTypingException; callers check IsProjectNameNull
        ''' before reading.
        ''' </summary>
        Public Property ProjectName() As String
            Get
                Try
                    Return CType(Me(Me.tableProject.ProjectNameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value ProjectName because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                ' Goes through the DataRow indexer, so MaxLength 50 and row change events apply.
                Me(Me.tableProject.ProjectNameColumn) = value
            End Set
        End Property


        Public Function IsProjectNameNull() As Boolean
            Return Me.IsNull(Me.tableProject.ProjectNameColumn)
        End Function


        Public Sub SetProjectNameNull()
            Me(Me.tableProject.ProjectNameColumn) = System.Convert.DBNull
        End Sub
    End Class


    ''' <summary>
    ''' Carries the row and action of one change; both are fixed at construction.
    ''' </summary>
    Public Class ProjectRowChangeEvent
        Inherits EventArgs

        Private eventRow As ProjectRow

        Private eventAction As DataRowAction

        Public Sub New(row As ProjectRow, action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ProjectRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler signature shared by all four typed row events of ProjectDataTable.
    ''' </summary>
    Public Delegate Sub ProjectRowChangeEventHandler(sender As Object, e As ProjectRowChangeEvent)
End Class
