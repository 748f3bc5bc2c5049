' Stand-in for SQL Server and the SMO client: the collections of server objects. See Smo.vb.
Namespace Microsoft.SqlServer.Management.Smo

    ''' <summary>
    ''' The objects of one kind that one object holds, in the file's order; found by position or,
    ''' ignoring case, by name (Nothing where none has it).
    ''' </summary>
    Public MustInherit Class SmoCollectionBase(Of T As NamedSmoObject)
        Implements IEnumerable(Of T)

        Private ReadOnly _parent As SqlSmoObject
        ''' <summary>
        ''' Position and enumeration follow this list, in the order the objects were read. SMO keeps
        ''' its collections sorted by name, so output built from this stub can come out in another
        ''' order.
        ''' </summary>
        Private ReadOnly _items As List(Of T)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of T))
            _parent = parent
            _items = items
        End Sub

        Public ReadOnly Property Parent() As SqlSmoObject
            Get
                Return _parent
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return _items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As T
            Get
                ' Case is always ignored here and only the name is compared, so among schema
                ' objects the first match in any schema is returned. SMO compares by the collation
                ' of the server or database and looks up a bare name in the default schema.
                Return _items.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class CheckCollection
        Inherits SmoCollectionBase(Of Check)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of Check))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class ColumnCollection
        Inherits SmoCollectionBase(Of Column)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of Column))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class DatabaseCollection
        Inherits SmoCollectionBase(Of Database)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of Database))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class DatabaseRoleCollection
        Inherits SmoCollectionBase(Of DatabaseRole)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of DatabaseRole))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class DataFileCollection
        Inherits SmoCollectionBase(Of DataFile)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of DataFile))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class DefaultCollection
        Inherits SmoCollectionBase(Of [Default])

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of [Default]))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class FileGroupCollection
        Inherits SmoCollectionBase(Of FileGroup)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of FileGroup))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class ForeignKeyCollection
        Inherits SmoCollectionBase(Of ForeignKey)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of ForeignKey))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class ForeignKeyColumnCollection
        Inherits SmoCollectionBase(Of ForeignKeyColumn)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of ForeignKeyColumn))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class IndexCollection
        Inherits SmoCollectionBase(Of Index)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of Index))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class IndexedColumnCollection
        Inherits SmoCollectionBase(Of IndexedColumn)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of IndexedColumn))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class RuleCollection
        Inherits SmoCollectionBase(Of Rule)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of Rule))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class StoredProcedureCollection
        Inherits SmoCollectionBase(Of StoredProcedure)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of StoredProcedure))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class StoredProcedureParameterCollection
        Inherits SmoCollectionBase(Of StoredProcedureParameter)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of StoredProcedureParameter))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class TableCollection
        Inherits SmoCollectionBase(Of Table)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of Table))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class TriggerCollection
        Inherits SmoCollectionBase(Of Trigger)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of Trigger))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class UserCollection
        Inherits SmoCollectionBase(Of User)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of User))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class UserDefinedDataTypeCollection
        Inherits SmoCollectionBase(Of UserDefinedDataType)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of UserDefinedDataType))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class UserDefinedFunctionCollection
        Inherits SmoCollectionBase(Of UserDefinedFunction)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of UserDefinedFunction))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class UserDefinedFunctionParameterCollection
        Inherits SmoCollectionBase(Of UserDefinedFunctionParameter)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of UserDefinedFunctionParameter))
            MyBase.New(parent, items)
        End Sub
    End Class

    Public NotInheritable Class ViewCollection
        Inherits SmoCollectionBase(Of View)

        Friend Sub New(ByVal parent As SqlSmoObject, ByVal items As List(Of View))
            MyBase.New(parent, items)
        End Sub
    End Class

End Namespace
