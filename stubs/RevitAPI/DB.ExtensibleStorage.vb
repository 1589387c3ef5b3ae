' Stand-in for the host API's Autodesk.Revit.DB.ExtensibleStorage: schemas (kept for the session by
' GUID) and entities, whose values the element keeps by schema GUID and field name.
Namespace Autodesk.Revit.DB.ExtensibleStorage

    Public Enum AccessLevel
        [Public] = 1
        Vendor = 2
        Application = 3
    End Enum

    Public Class Field
        Friend Sub New(schema As Schema, name As String, valueType As Type)
            Me.Schema = schema
            FieldName = name
            Me.ValueType = valueType
        End Sub
        Public ReadOnly Property Schema As Schema
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property ValueType As Type
    End Class

    Public Class FieldBuilder
        Friend ReadOnly Name As String
        Friend ReadOnly ValueType As Type
        Friend Sub New(name As String, valueType As Type)
            Me.Name = name
            Me.ValueType = valueType
        End Sub
    End Class

    Public Class Schema
        Friend Shared ReadOnly Registered As New Dictionary(Of Guid, Schema)
        Private ReadOnly mFields As New List(Of Field)

        Friend Sub New(guid As Guid, name As String, fields As IEnumerable(Of FieldBuilder))
            Me.GUID = guid
            SchemaName = name
            For Each f In fields
                mFields.Add(New Field(Me, f.Name, f.ValueType))
            Next
        End Sub

        Public ReadOnly Property GUID As Guid
        Public ReadOnly Property SchemaName As String
        Public Property ReadAccessLevel As AccessLevel = AccessLevel.Public
        Public Property WriteAccessLevel As AccessLevel = AccessLevel.Public
        Public Property VendorId As String = ""

        Public Function GetField(fieldName As String) As Field
            Return mFields.FirstOrDefault(Function(f) f.FieldName = fieldName)
        End Function
        Public Shared Function Lookup(guid As Guid) As Schema
            Dim s As Schema = Nothing
            Registered.TryGetValue(guid, s)
            Return s
        End Function
    End Class

    Public Class SchemaBuilder
        Private ReadOnly mGuid As Guid
        Private mName As String = ""
        Private mRead As AccessLevel = AccessLevel.Public
        Private mWrite As AccessLevel = AccessLevel.Public
        Private mVendor As String = ""
        Private ReadOnly mFields As New List(Of FieldBuilder)

        Public Sub New(guid As Guid)
            mGuid = guid
        End Sub
        Public Function SetReadAccessLevel(level As AccessLevel) As SchemaBuilder
            mRead = level
            Return Me
        End Function
        Public Function SetWriteAccessLevel(level As AccessLevel) As SchemaBuilder
            mWrite = level
            Return Me
        End Function
        Public Function SetVendorId(vendorId As String) As SchemaBuilder
            mVendor = vendorId
            Return Me
        End Function
        Public Function SetSchemaName(name As String) As SchemaBuilder
            mName = name
            Return Me
        End Function
        Public Function AddSimpleField(fieldName As String, fieldType As Type) As FieldBuilder
            Dim f As New FieldBuilder(fieldName, fieldType)
            mFields.Add(f)
            Return f
        End Function
        ''' <summary>Registers the schema; a schema already registered under the GUID is given back as it is.</summary>
        Public Function Finish() As Schema
            SyncLock Schema.Registered
                Dim existing = Schema.Lookup(mGuid)
                If existing IsNot Nothing Then Return existing
                Dim s As New Schema(mGuid, mName, mFields) With {.ReadAccessLevel = mRead, .WriteAccessLevel = mWrite, .VendorId = mVendor}
                Schema.Registered(mGuid) = s
                Return s
            End SyncLock
        End Function
    End Class

    ''' <summary>Values of one schema on one element (an entity without a schema is not valid).</summary>
    Public Class Entity
        Friend ReadOnly Values As Dictionary(Of String, Object)

        Public Sub New()
            Values = New Dictionary(Of String, Object)
        End Sub
        Public Sub New(schema As Schema)
            Me.New()
            Me.Schema = schema
        End Sub
        Friend Sub New(schema As Schema, values As Dictionary(Of String, Object))
            Me.Schema = schema
            Me.Values = New Dictionary(Of String, Object)(values)
        End Sub

        Public ReadOnly Property Schema As Schema

        Public Function [Get](Of T)(field As Field) As T
            Dim fieldName = field.FieldName
            If Schema Is Nothing Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The entity is not valid.")
            If Schema.GetField(fieldName) Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The schema has no field """ & fieldName & """.")
            Dim v As Object = Nothing
            If Not Values.TryGetValue(fieldName, v) OrElse v Is Nothing Then
                If GetType(T) Is GetType(String) Then Return CType(CObj(""), T)
                Return Nothing
            End If
            ' A stored value of another type is converted with the invariant culture here, whereas
            ' Revit's Entity.Get throws when T differs from the field's value type.
            If TypeOf v Is T Then Return DirectCast(v, T)
            Return CType(Convert.ChangeType(v, GetType(T), Globalization.CultureInfo.InvariantCulture), T)
        End Function

        Public Sub [Set](Of T)(field As Field, value As T)
            Dim fieldName = field.FieldName
            If Schema Is Nothing Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The entity is not valid.")
            If Schema.GetField(fieldName) Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The schema has no field """ & fieldName & """.")
            ' Any value is stored under the field name with no type check; Revit's Entity.Set
            ' rejects a value whose type does not match the field.
            Values(fieldName) = value
        End Sub
    End Class

End Namespace
