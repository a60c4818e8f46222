' Declares five attribute types that hold conversion settings as plain values for other code to
' read through reflection. Nearly every member only stores and returns its value. The exceptions
' are a constructor that rejects an empty type name, a few setters that pass text through
' Functions.FixNullString, a getter that falls back to TypeName, and a method that parses
' TranslateEvents into a cached dictionary.
Option Explicit On

Imports System.CodeDom.Compiler
Imports System.ComponentModel

''' <summary>
''' Classes tagged with this Attribute carry conversion hints for the VB6 converter.
''' </summary>
<AttributeUsage(AttributeTargets.All)> Public Class VB6AnnotationAttribute
    Inherits Attribute

    ''' <summary>
    ''' The class has only the implicit parameterless constructor, so each of these values can only
    ''' be given as a named argument on its property. Any value not named keeps the initialiser
    ''' shown here.
    ''' </summary>
    Private m_UseClassSuffix As Boolean
    Private m_GlobalClass As Boolean
    Private m_GraphicMethod As Boolean
    ''' <summary>
    ''' WarningID starts at None and ResFormat at Custom. Both offsets start at -1, which stays
    ''' distinct from a real offset of zero.
    ''' </summary>
    Private m_WarningID As VB6WarningID = VB6WarningID.None
    Private m_ResFormat As VB6ResFormat = VB6ResFormat.Custom
    Private m_ResLengthOffset As Integer = -1
    Private m_ResDataOffset As Integer = -1

    ''' <summary>
    ''' Set/Get, whether the Class should be converted with a "Class" suffix.
    ''' </summary>
    Public Property UseClassSuffix() As Boolean
        Get
            Return m_UseClassSuffix
        End Get
        Set(ByVal value As Boolean)
            m_UseClassSuffix = value
        End Set
    End Property

    ''' <summary>
    ''' Mark a Class as global so it's Methods omit the qualifier at conversion
    ''' </summary>
    Public Property GlobalClass() As Boolean
        Get
            Return m_GlobalClass
        End Get
        Set(ByVal value As Boolean)
            m_GlobalClass = value
        End Set
    End Property

    Public Property GraphicMethod() As Boolean
        Get
            Return m_GraphicMethod
        End Get
        Set(ByVal value As Boolean)
            m_GraphicMethod = value
        End Set
    End Property

    Public Property WarningID() As VB6WarningID
        Get
            Return m_WarningID
        End Get
        Set(ByVal value As VB6WarningID)
            m_WarningID = value
        End Set
    End Property

    Public Property ResFormat() As VB6ResFormat
        Get
            Return m_ResFormat
        End Get
        Set(ByVal value As VB6ResFormat)
            m_ResFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes m_ResLengthOffset, paired with ResDataOffset below.
    ''' </summary>
    Public Property ResLengthOffse() As Integer
        Get
            Return m_ResLengthOffset
        End Get
        Set(ByVal value As Integer)
            m_ResLengthOffset = value
        End Set
    End Property

    Public Property ResDataOffset() As Integer
        Get
            Return m_ResDataOffset
        End Get
        Set(ByVal value As Integer)
            m_ResDataOffset = value
        End Set
    End Property

End Class

''' <summary>
''' Limited to properties. Unlike VB6AnnotationAttribute, its values are fixed by the constructor
''' and exposed only through read-only properties.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class VB6BinaryPropertyAttribute
    Inherits Attribute

    Private m_BinaryFormat As VB6BinaryFormat = VB6BinaryFormat.None
    Private m_DataOffset As Integer = -1
    Private m_LengthOffset As Integer = -1

    ''' <summary>
    ''' Marks the target property as binary property. 
    ''' </summary>
    ''' <param name="binaryFormat">The binary format of the property.</param>
    ''' <param name="lengthOffset">The Offset of the property length field.</param>
    ''' <param name="dataOffset">The Offset of the property value field.</param>
    Public Sub New(binaryFormat As VB6BinaryFormat, Optional lengthOffset As Integer = -1, Optional dataOffset As Integer = -1)
        ' The parameter order is lengthOffset, then dataOffset, which is the reverse of the field
        ' declarations. An omitted offset stays -1, so New(format, 4) gives LengthOffset 4 and
        ' DataOffset -1.
        m_BinaryFormat = binaryFormat
        m_LengthOffset = lengthOffset
        m_DataOffset = dataOffset
    End Sub

    Public ReadOnly Property BinaryFormat As VB6BinaryFormat
        Get
            Return m_BinaryFormat
        End Get
    End Property

    Public ReadOnly Property DataOffset As Integer
        Get
            Return m_DataOffset
        End Get
    End Property

    Public ReadOnly Property LengthOffset As Integer
        Get
            Return m_LengthOffset
        End Get
    End Property

End Class

''' <summary>
''' Limited to classes and structures. TypeName is the only required value, and everything else is
''' set through named arguments.
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Struct)> Public Class VB6ObjectAttribute
    Inherits Attribute

    ''' <summary>
    ''' Most string settings start as empty strings. AlternateName and DefaultMember start as
    ''' Nothing, and AlternateName treats Nothing as the signal to fall back to TypeName.
    ''' </summary>
    Private m_TypeName As String = ""
    Private m_InheritedMembers As String = ""
    Private m_IgnoreMembers As String = ""
    Private m_TranslateProperties As String = ""
    Private m_TranslateEvents As String = ""
    Private m_AlternateName As String = Nothing
    Private m_DefaultMember As String = Nothing
    Private m_MappingType As Type = Nothing
    Private m_DependsOnAssemblies As String = ""
    Private m_DependsOnComClasses As String = ""
    ''' <summary>
    ''' Stays Nothing until GetTranslatedEventsDict first runs. After that it holds the parsed
    ''' result of TranslateEvents.
    ''' </summary>
    Private transEvents As StringDictionary(Of String)

    Public Sub New(typeName As String)
        ' Both Nothing and an empty string throw here, so every instance has a non-empty TypeName.
        If String.IsNullOrEmpty(typeName) Then Throw New ArgumentException("TypeName can't be empty or null")
        m_TypeName = typeName
    End Sub

    Public ReadOnly Property TypeName As String
        Get
            Return m_TypeName
        End Get
    End Property

    Public Property InheritedMembers As String
        Get
            Return m_InheritedMembers
        End Get
        Set(value As String)
            m_InheritedMembers = value
        End Set
    End Property

    Public Property IgnoreMembers As String
        Get
            Return m_IgnoreMembers
        End Get
        Set(value As String)
            ' Among this class's setters, only this one passes its value through
            ' Functions.FixNullString. The other setters store what they are given.
            m_IgnoreMembers = Functions.FixNullString(value)
        End Set
    End Property

    Public Property TranslateProperties As String
        Get
            Return m_TranslateProperties
        End Get
        Set(value As String)
            m_TranslateProperties = value
        End Set
    End Property

    Public Property TranslateEvents As String
        Get
            Return m_TranslateEvents
        End Get
        Set(value As String)
            m_TranslateEvents = value
        End Set
    End Property

    ''' <summary>
    ''' Usually TypeName.
    ''' </summary>
    Public Property AlternateName As String
        Get
            ' Setting the property to Nothing restores the fallback: the next read copies TypeName
            ' into the field and returns it.
            If m_AlternateName Is Nothing Then m_AlternateName = TypeName
            Return m_AlternateName
        End Get
        Set(value As String)
            m_AlternateName = value
        End Set
    End Property

    Public Property DefaultMember As String
        Get
            Return m_DefaultMember
        End Get
        Set(value As String)
            m_DefaultMember = value
        End Set
    End Property

    Public Property MappingType As Type
        Get
            Return m_MappingType
        End Get
        Set(value As Type)
            m_MappingType = value
        End Set
    End Property

    Public Property DependsOnAssemblies As String
        Get
            Return m_DependsOnAssemblies
        End Get
        Set(value As String)
            m_DependsOnAssemblies = value
        End Set
    End Property

    Public Property DependsOnComClasses As String
        Get
            Return m_DependsOnComClasses
        End Get
        Set(value As String)
            m_DependsOnComClasses = value
        End Set
    End Property

    ''' <summary>
    ''' Returns TranslateEvents as string Dictionary
    ''' </summary>
    Public Function GetTranslatedEventsDict() As StringDictionary(Of String)
        ' The dictionary is built once and the same instance is returned on every later call. A
        ' change to TranslateEvents after the first call is not reflected in the result.
        If transEvents Is Nothing Then
            transEvents = New StringDictionary(Of String)
            Dim item As String
            Dim Items As String()
            ' Entries are separated by commas, and each entry is a name and value joined by "=".
            ' For example, "Click=OnClick,Load" adds Click mapped to OnClick and skips "Load". No
            ' trimming is done, so spaces around the separators stay in the keys and values.
            For Each item In TranslateEvents.Split(","c)
                Items = item.Split("="c)
                ' Only entries with exactly one "=" are kept. An empty entry gives one part and
                ' "a=b=c" gives three, so both are skipped, and an empty TranslateEvents yields an
                ' empty dictionary.
                If Items.Length = 2 Then
                    transEvents.Add(Items(0), Items(1))
                End If
            Next
        End If
        Return transEvents
    End Function

End Class

''' <summary>
''' Applied at assembly level. Each constructor sets only one of RootNamespace and DesignTimeOnly,
''' leaving the other at its default of "" or False.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)> Public Class VB6SupportLibraryAttribute
    Inherits Attribute

    Private ReadOnly m_RootNamespace As String = ""
    Private m_DesignTimeOnly As Boolean
    Private m_Description As String = ""

    Public Sub New(designTimeOnly As Boolean)
        m_DesignTimeOnly = designTimeOnly
    End Sub

    Public Sub New(rootNamespace As String)
        ' The condition tests the argument for Nothing, with an empty string as the other choice.
        ' RootNamespace is read-only, so this constructor is the only place it is set.
        m_RootNamespace = Functions.IIF(Of String)(rootNamespace IsNot Nothing, rootNamespace, "")
    End Sub

    Public ReadOnly Property RootNamespace As String
        Get
            Return m_RootNamespace
        End Get
    End Property

    Public ReadOnly Property DesignTimeOnly As Boolean
        Get
            Return m_DesignTimeOnly
        End Get
    End Property

    Public Property Description As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            ' Description goes through Functions.FixNullString on assignment. Its initial value is
            ' an empty string.
            m_Description = Functions.FixNullString(value)
        End Set
    End Property

End Class

''' <summary>
''' Applies to classes, structures, methods, properties and fields. MemberName and WarningID come
''' from the constructor, and the remaining settings come from named arguments.
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Struct Or AttributeTargets.Method Or AttributeTargets.Property Or AttributeTargets.Field)> Public Class VB6TranslateAttribute
    Inherits Attribute

    Private ReadOnly m_MemberName As String
    Private m_ArgumentOrder As String = ""
    Private m_WarningID As VB6WarningID = VB6WarningID.None
    Private m_SupportsNull As Boolean = False
    Private m_SuppressDefaultMemberConversion As String = ""
    Private m_EnumMappingType As Type = Nothing
    ''' <summary>
    ''' Declared as a public field, so it can be given as a named argument just like the properties.
    ''' It stays Nothing when not given.
    ''' </summary>
    Public ConstantValue As Object = Nothing

    ''' <summary>
    ''' WarningID has no setter, so the optional constructor argument is the only way to change it
    ''' from None. MemberName is stored as passed and is not checked for Nothing or empty.
    ''' </summary>
    Public Sub New(memberName As String, Optional warningID As VB6WarningID = VB6WarningID.None)
        m_MemberName = memberName
        m_WarningID = warningID
    End Sub


    Public ReadOnly Property MemberName As String
        Get
            Return m_MemberName
        End Get
    End Property

    ''' <summary>
    ''' A comma separated list of the arguments in the order the converter should convert them
    ''' </summary>
    Public Property ArgumentOrder As String
        Get
            Return m_ArgumentOrder
        End Get
        Set(value As String)
            ' The list is stored as given. Any splitting into argument names is left to the code
            ' that reads it.
            m_ArgumentOrder = value
        End Set
    End Property

    Public ReadOnly Property WarningID() As VB6WarningID
        Get
            Return m_WarningID
        End Get
    End Property

    ''' <summary>
    ''' Whether the member supports Null Values.
    ''' </summary>
    Public Property SupportsNull As Boolean
        Get
            Return m_SupportsNull
        End Get
        Set(value As Boolean)
            m_SupportsNull = value
        End Set
    End Property

    Public Property SuppressDefaultMemberConversion As String
        Get
            Return m_SuppressDefaultMemberConversion
        End Get
        Set(value As String)
            m_SuppressDefaultMemberConversion = value
        End Set
    End Property

    Public Property EnumMappingType As Type
        Get
            Return m_EnumMappingType
        End Get
        Set(value As Type)
            m_EnumMappingType = value
        End Set
    End Property

End Class
