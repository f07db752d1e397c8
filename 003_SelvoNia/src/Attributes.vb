''' <summary>
''' Attributes that the record types carry to describe their storage. Each keeps the value given to it.
''' </summary>
<AttributeUsage(AttributeTargets.Class)>
Public Class DatabaseTableName
    Inherits Attribute
    ''' <summary>
    ''' Set only by the constructor; a class can carry this attribute at most once, since
    ''' AllowMultiple is left at its default of False.
    ''' </summary>
    Public ReadOnly Name As String
    Public Sub New(name As String)
        Me.Name = name
    End Sub
End Class

''' <summary>
''' This attribute and each one below can mark only fields or properties, once per member.
''' </summary>
<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
Public Class DatabaseFieldName
    Inherits Attribute
    Public ReadOnly Name As String
    Public Sub New(name As String)
        Me.Name = name
    End Sub
End Class

<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
Public Class DatabaseFieldType
    Inherits Attribute
    ''' <summary>
    ''' A System.Data.DbType value, fixed when the attribute is constructed.
    ''' </summary>
    Public ReadOnly Type As DbType
    Public Sub New(type As DbType)
        Me.Type = type
    End Sub
End Class

<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
Public Class DisplayType
    Inherits Attribute
    ''' <summary>
    ''' Holds a .NET Type, passed as GetType(...), rather than a DbType.
    ''' </summary>
    Public ReadOnly Type As Type
    Public Sub New(type As Type)
        Me.Type = type
    End Sub
End Class

''' <summary>
''' Carries no value, so only its presence on a member counts, as with the four marker attributes
''' after it.
''' </summary>
<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
Public Class DatabasePrimaryKey
    Inherits Attribute
End Class

<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
Public Class NonPersistent
    Inherits Attribute
End Class

<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
Public Class NonNullable
    Inherits Attribute
End Class

<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
Public Class ListIndex
    Inherits Attribute
End Class

<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
Public Class IsUpdateWhereOperator
    Inherits Attribute
End Class
