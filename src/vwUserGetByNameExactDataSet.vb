' A typed ADO.NET DataSet holds one "User" table with an Integer UserID column and a String
' UserName column, and nests strongly typed table, row and row-change event classes inside it. The
' public constructor builds the schema through InitClass and InitClassBase and then attaches
' SchemaChanged to the table and relation collections. The serialization constructor and
' ReadXmlSerializable rebuild the same typed table from binary or XML data. Typed accessors read
' through cached fields: tableUser in the set, and the two column fields in the table. InitVars
' must refresh those fields after any clone, deserialization or table removal, because UserRow
' properties read their values through them.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

<Serializable()> _
Public Class vwUserGetByNameExactDataSet
    Inherits DataSet

    'This is the constructor where we create the tables and columns
    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket the whole schema build, so the set is initialized as one
        ' unit before any handler is attached.
        Me.BeginInit()
        InitClass()
        ' One handler is shared by the table and relation collections; SchemaChanged ignores
        ' everything except removals.
        Dim schemaChangedHandler As New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        EndInit()

    End Sub
    'Below is each table
    Private tableUser As UserDataTable

    ''' <summary>
    ''' IncludeSchema is the default; ReadXmlSerializable and the serialization constructor check
    ''' the mode to decide whether the incoming schema must be merged into this typed set.
    ''' </summary>
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property User() As UserDataTable
        Get
            ' Returns the cached field, not a lookup by name, so after the "User" table is removed
            ' this gives Nothing once SchemaChanged has re-run InitVars.
            Return Me.tableUser
        End Get
    End Property

    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal Value As Global.System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = Value
        End Set
    End Property
    ''' <summary>
    ''' Shadowed only to hide the collection from designer serialization; it forwards to the base
    ''' collection unchanged, and Relations below follows the same pattern.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Shadowed only to attach DefaultValue(True) for designers; reads and writes go straight to
    ''' the base property.
    ''' </summary>
    <DefaultValue(True)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(ByVal Value As Boolean)
            MyBase.EnforceConstraints = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds only the table schema through InitClassBase, so the extended properties that
    ''' InitClass adds are not recreated on this path.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClassBase()
        Me.EndInit()
    End Sub

    Public Overrides Function Clone() As DataSet
        ' The base Clone copies the schema into a new instance of this type; InitVars then binds
        ' tableUser to the clone's own "User" table so the User property returns the copy's table.
        Dim cln As vwUserGetByNameExactDataSet = CType(MyBase.Clone, vwUserGetByNameExactDataSet)
        cln.InitVars()
        Return cln
    End Function

    ''' <summary>
    ''' Returning False here and in the two functions below keeps tables and relations out of
    ''' designer serialization; the schema is provided through GetSchemaSerializable instead.
    ''' </summary>
    Protected Overloads Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    Protected Overloads Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function
    Private Function ShouldSerializeUser() As Boolean
        Return False
    End Function

    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        ' With an embedded schema, the set is reset and the XML is first read into a plain
        ' DataSet. The UserDataTable(table) constructor copies only table-level settings and no
        ' columns, so Merge with MissingSchemaAction.Add is what brings the columns and rows into
        ' the typed table. InitVars then binds the column fields to them.
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("User")) Is Nothing) Then
                Me.Tables.Add(New UserDataTable(ds.Tables("User")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' preserveChanges False lets incoming values replace values in existing rows; after
            ' the Reset above, the set is empty anyway.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' Without an embedded schema, this set's own typed schema is kept; the extended
            ' properties added by InitClass are dropped before the XML is read directly into it.
            Me.ExtendedProperties.Clear()
            Me.ReadXml(reader)
            Me.InitVars()
        End If

    End Sub

    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        ' The schema is written to memory and read back. Position must be rewound to 0 first, or
        ' the reader would start at the end of the stream and find nothing.
        Dim stream As New System.IO.MemoryStream()
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function

    Friend Overloads Sub InitVars()
        ' Passing True also refreshes the table's cached column fields.
        Call InitVars(True)
    End Sub

    ''' <summary>
    ''' initTable is False only in the binary deserialization constructor, where UserDataTable's own
    ''' serialization constructor has already run its InitVars. If a "User" table exists but is not
    ''' a UserDataTable, the CType throws InvalidCastException; a missing table simply leaves the
    ''' field Nothing.
    ''' </summary>
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
          Me.tableUser = CType(Tables("User"), UserDataTable)
        If initTable Then
            If Not (Me.tableUser Is Nothing) Then
                Me.tableUser.InitVars()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only removals matter, because only then can the cached tableUser point at a table that no
    ''' longer belongs to the set. For example, Tables.Remove("User") sets it to Nothing here.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Adds this set's full schema to xs and returns a complex type whose sequence holds one xs:any
    ''' in the set's namespace, so element content is validated against that added schema. Each call
    ''' builds a fresh instance just to obtain the schema.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As vwUserGetByNameExactDataSet = New vwUserGetByNameExactDataSet()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()

        xs.Add(ds.GetSchemaSerializable)
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Return type
    End Function

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Passing False for schema construction keeps the base class from building the schema,
        ' because this constructor does that itself on the XML path.
        MyBase.New(info, context, False)

        ' In binary form the base has already restored the typed tables with their columns, so
        ' only the cached field and the handlers need setting up.
        If (Me.IsBinarySerialized(info, context) = True) Then
            InitVars(False)
            Dim schemaChangedHandler1 As New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
        Else
            ' The XML path reads the schema string first. The schema has to be in place before
            ' GetSerializationData loads the row data into it.
            Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
            If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
                Dim ds As DataSet = New DataSet()
                ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
                ' Same merge sequence as ReadXmlSerializable, but only the schema is merged here,
                ' not data.
                If (Not (ds.Tables("User")) Is Nothing) Then
                    Me.Tables.Add(New UserDataTable(ds.Tables("User")))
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
            Me.GetSerializationData(info, context)

            Dim schemaChangedHandler As New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
            AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        End If

    End Sub


    ''' <summary>
    ''' Builds the table, then stores descriptive string metadata in ExtendedProperties. Add rejects
    ''' duplicate keys, so this may run only once per instance; only the public constructor calls
    ''' it. Nothing in this class reads these entries back.
    ''' </summary>
    Private Sub InitClass()
        'initializes the table first
        InitClassBase()

        ExtendedProperties.Add("DataAdapterName", "vwUserGetByNameExactDataAdapter")
        ExtendedProperties.Add("BigImage", " ")

        ExtendedProperties.Add("SmallImage", " ")

        ExtendedProperties.Add("Image", " ")

        ExtendedProperties.Add("Deklarit.PermissionBaseId", "2017")

        ExtendedProperties.Add("DataSetName", "vwUserGetByNameExactDataSet")

        ExtendedProperties.Add("DataAdapterInterfaceName", "IvwUserGetByNameExactDataAdapter")

        ExtendedProperties.Add("ObjectName", "vwUserGetByNameExact")

        ExtendedProperties.Add("ObjectDescription", "vwUserGetByNameExact")

        ExtendedProperties.Add("ObjectType", "DataProvider")

        ExtendedProperties.Add("ObjectPath", "\DataProviders")

        ExtendedProperties.Add("NameSpace", "SampleTrackingSystemDK")

        ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")

        ExtendedProperties.Add("CachePriority", "Medium")

        ExtendedProperties.Add("DefaultBusinessComponent", "User")

        ExtendedProperties.Add("Deklarit.BCForNewOption", "")

        ExtendedProperties.Add("Deklarit.DescriptionAttribute", "")

        ExtendedProperties.Add("Deklarit.LowCardinality", "False")


    End Sub
    Private Sub InitClassBase()
        ' DataSetName and Namespace set here become the root element name and namespace used by
        ' XML serialization and by GetTypedDataSetSchema.
        Me.DataSetName = "vwUserGetByNameExactDataSet"
        Me.Namespace = "http://www.tempuri.org/vwUserGetByNameExact"

        ' The one table is created and cached in the same step, so tableUser is valid as soon as
        ' construction ends.
        Me.tableUser = New UserDataTable()
        MyBase.Tables.Add(Me.tableUser)

    End Sub

    ''' <summary>
    ''' Typed table for the "User" rows: it creates the two columns, produces UserRow instances, and
    ''' relays the base row events as typed events.
    ''' </summary>
    <Serializable()> _
Public Class UserDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' The cast is valid because NewRowFromBuilder makes every row a UserRow; an index outside
        ''' 0 to Count - 1 throws from the Rows collection.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As UserRow
            Get
                Return CType(Me.Rows(index), UserRow)
            End Get
        End Property

        Public Event UserRowChanged As UserRowChangeEventHandler

        Public Event UserRowChanging As UserRowChangeEventHandler

        Public Event UserRowDeleted As UserRowChangeEventHandler

        Public Event UserRowDeleting As UserRowChangeEventHandler

        Private columnUserID As DataColumn

        Private columnUserName As DataColumn

        Public Sub New()
            MyBase.New()
            Me.TableName = "User"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from a table read out of plain XML; its columns are added
        ''' afterwards by the caller's Merge. CaseSensitive, Locale and Namespace are copied only
        ''' when they differ from the source's DataSet, so otherwise the containing set's values
        ''' apply. The source table must belong to a DataSet, or the comparisons fail with a null
        ''' reference.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)

            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If

            ' Locales are compared by their string names rather than as culture objects.
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Me.Locale = table.Locale
            End If

            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If

            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property


        ''' <summary>
        ''' Lets For Each walk the rows; items come back typed as Object and need a cast to UserRow.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        Public Overrides Function Clone() As DataTable
            ' InitVars rebinds the column fields to the clone's own columns, so typed row access
            ' on the copy uses the copy's columns.
            Dim cln As UserDataTable = CType(MyBase.Clone, UserDataTable)
            cln.InitVars()
            Return cln
        End Function

        Public Sub AddUserRow(ByVal row As UserRow)
            Me.Rows.Add(row)
        End Sub

        Public Function NewUserRow() As UserRow
            Return CType(Me.NewRow, UserRow)
        End Function

        ''' <summary>
        ''' Every NewRow call ends here, which is why all casts to UserRow in this file succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New UserRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(Global.SampleTrackingSystemDK.vwUserGetByNameExactDataSet.UserRow)
        End Function

        Public Sub RemoveUserRow(ByVal row As UserRow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' The returned type is a sequence of any number of XML Schema elements (MinOccurs 0,
        ''' MaxOccurs unbounded via Decimal.MaxValue) followed by one required diffgram element.
        ''' Fixed attributes record the set's namespace and the table type name.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
            Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
            Dim ds As vwUserGetByNameExactDataSet = New vwUserGetByNameExactDataSet()
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "UserDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The base restores the columns from serialized data, and InitVars finds them by name.
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property UserIDColumn() As DataColumn
            Get
                Return Me.columnUserID
            End Get
        End Property

        Public ReadOnly Property UserNameColumn() As DataColumn
            Get
                Return Me.columnUserName
            End Get
        End Property


        ''' <summary>
        ''' ItemArray fills columns in the order InitClass added them, so AddUserRow(7, "abc") sets
        ''' UserID 7 and UserName "abc" in a single add.
        ''' </summary>
        Public Function AddUserRow(ByVal userID As Integer, ByVal userName As String) As UserRow
            Dim rowUserRow As UserRow = CType(Me.NewRow, UserRow)
            rowUserRow.ItemArray = New Object() {userID, userName}
            Me.Rows.Add(rowUserRow)
            Return rowUserRow
        End Function

        ''' <summary>
        ''' Lookup is by column name; a renamed or missing column leaves the field Nothing, and
        ''' UserRow accessors then fail.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnUserID = Me.Columns("UserID")
            Me.columnUserName = Me.Columns("UserName")
        End Sub

        ''' <summary>
        ''' UserID is Integer and UserName is String limited to 50 characters; a longer string is
        ''' rejected when assigned. DBNull defaults make every new row start with both values null.
        ''' Entries such as AllowDBNulls "false" and ReadOnly "true" are metadata strings only; the
        ''' DataColumn's own AllowDBNull and ReadOnly settings are left at their defaults.
        ''' </summary>
        Public Sub InitClass()
            Me.columnUserID = New DataColumn("UserID", GetType(Integer), "", System.Data.MappingType.Element)
            Me.columnUserID.Caption = "User ID"
            Me.columnUserID.DefaultValue = Global.System.Convert.DBNull
            Me.columnUserID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnUserID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnUserID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnUserID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnUserID.ExtendedProperties.Add("IsKey", "false")
            Me.columnUserID.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnUserID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnUserID.ExtendedProperties.Add("Description", "User ID")
            Me.columnUserID.ExtendedProperties.Add("Length", "5")
            Me.columnUserID.ExtendedProperties.Add("Decimals", "0")
            Me.columnUserID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnUserID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnUserID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnUserID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnUserID.ExtendedProperties.Add("Deklarit.InternalName", "UserID")
            Me.Columns.Add(Me.columnUserID)
            Me.columnUserName = New DataColumn("UserName", GetType(String), "", System.Data.MappingType.Element)
            Me.columnUserName.Caption = "User Name"
            Me.columnUserName.MaxLength = 50
            Me.columnUserName.DefaultValue = Global.System.Convert.DBNull
            Me.columnUserName.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnUserName.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnUserName.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnUserName.ExtendedProperties.Add("IsKey", "false")
            Me.columnUserName.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnUserName.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnUserName.ExtendedProperties.Add("Description", "User Name")
            Me.columnUserName.ExtendedProperties.Add("Length", "50")
            Me.columnUserName.ExtendedProperties.Add("Decimals", "0")
            Me.columnUserName.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnUserName.ExtendedProperties.Add("IsInReader", "true")
            Me.columnUserName.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnUserName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnUserName.ExtendedProperties.Add("Deklarit.InternalName", "UserName")
            Me.Columns.Add(Me.columnUserName)
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "vwUserGetByNameExact")
            Me.ExtendedProperties.Add("Description", "User")
            Me.ExtendedProperties.Add("HasOrder", "false")
            Me.ExtendedProperties.Add("OrderAttributes", "")
            Me.ExtendedProperties.Add("Deklarit.NumberOfRows", "0")

        End Sub

        ''' <summary>
        ''' The base handler runs first, then the typed event carries the same row, cast to UserRow,
        ''' and the same action; the three overrides below follow the same order.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent UserRowChanged(Me, New UserRowChangeEvent(CType(e.Row, UserRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent UserRowChanging(Me, New UserRowChangeEvent(CType(e.Row, UserRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent UserRowDeleted(Me, New UserRowChangeEvent(CType(e.Row, UserRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent UserRowDeleting(Me, New UserRowChangeEvent(CType(e.Row, UserRow), e.Action))
        End Sub

    End Class

    ''' <summary>
    ''' Typed row that caches its owning UserDataTable at construction and reads each value through
    ''' that table's column fields.
    ''' </summary>
    Public Class UserRow
        Inherits DataRow

        Private tableUser As UserDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableUser = CType(Me.Table, UserDataTable)
        End Sub

        Public Property UserID() As Integer
            Get
                Try
                    ' A DBNull value cannot convert to Integer, so the InvalidCastException is
                    ' rethrown as StrongTypingException. For a row fresh from NewUserRow, which
                    ' defaults to DBNull, this throws until UserID is set; check IsUserIDNull
                    ' first.
                    Return CType(Me(Me.tableUser.UserIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value UserID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(Me.tableUser.UserIDColumn) = Value
            End Set
        End Property

        Public Function IsUserIDNull() As Boolean
            Return Me.IsNull(Me.tableUser.UserIDColumn)
        End Function

        Public Sub SetUserIDNull()
            Me(Me.tableUser.UserIDColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property UserName() As String
            Get
                Try
                    ' Same DBNull rule as UserID: call IsUserNameNull before reading to avoid
                    ' StrongTypingException.
                    Return CType(Me(Me.tableUser.UserNameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value UserName because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tableUser.UserNameColumn) = Value
            End Set
        End Property

        Public Function IsUserNameNull() As Boolean
            Return Me.IsNull(Me.tableUser.UserNameColumn)
        End Function

        Public Sub SetUserNameNull()
            Me(Me.tableUser.UserNameColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Immutable event arguments pairing the affected UserRow with the DataRowAction reported by
    ''' the base table event.
    ''' </summary>
    Public Class UserRowChangeEvent
        Inherits EventArgs

        Private eventRow As UserRow

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As UserRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As UserRow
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
    ''' Signature shared by all four typed row events raised by UserDataTable.
    ''' </summary>
    Public Delegate Sub UserRowChangeEventHandler(ByVal sender As Object, ByVal e As UserRowChangeEvent)
End Class
