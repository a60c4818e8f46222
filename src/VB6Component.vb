Option Explicit On

Imports System.ComponentModel

''' <summary>
''' Base class for library components.
''' </summary>
Public Class VB6Component
    Inherits Component
    Implements IVB6Component, IVB6HasParentForm

    Private m_Name As String = ""
    Private m_Parent As Object
    Private m_Tag As Object = Nothing

    ''' <summary>
    ''' The Name of the VB6 Component
    ''' </summary>
    Public Property Name() As String Implements IVB6Component.Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' The control index within the parent form.
    ''' </summary>
    ''' <value>A System.Int16 value.</value>
    ''' <returns>Returns the control index.</returns>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' Computed on every read and never stored. It is hidden from designer serialization,
            ' so it is not written to designer code.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return m_Parent
        End Get
    End Property

    <Browsable(False)>
    Public Property ParentForm As IVB6ComponentContainer Implements IVB6HasParentForm.ParentForm
        Get
            ' Parent is typed Object. If it holds something that does not implement
            ' IVB6ComponentContainer, this cast throws InvalidCastException.
            Return CType(m_Parent, IVB6ComponentContainer)
        End Get
        Set(value As IVB6ComponentContainer)
            ' Stores whatever VB6Utils.SetParentForm returns, which need not be value itself.
            m_Parent = VB6Utils.SetParentForm(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' An Object reference.
    ''' </summary>
    <TypeConverter(GetType(StringConverter)), DefaultValue(CType(Nothing, String))>
    Public Property Tag() As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal Value As Object)
            m_Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer. Reads compile with an obsolete warning and return the component
    ''' itself.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself."),
    VB6Annotation(WarningID:=VB6WarningID.Object)>
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property


End Class

''' <summary>
''' Base for components that defer property writes until initialization ends.
''' </summary>
Public MustInherit Class VB6ComponentWrapper
    Inherits VB6Component
    Implements ISupportInitialize

    Protected InnerComponent As Component

    ''' <summary>
    ''' Starts True, so writes are cached from construction until EndInit even if BeginInit is never
    ''' called.
    ''' </summary>
    Private m_ObjectIsInitializing As Boolean = True

    Private CachedPropertiesDict As StringDictionary(Of Object)

    ''' <summary>
    ''' BeginInit does not set the flag again. Once EndInit has run, later writes are never cached.
    ''' </summary>
    Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub

    Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        ' The flag must be cleared before the replay. A setter that routes through
        ' WriteCacheProperty then gets False and applies its value instead of caching it again.
        m_ObjectIsInitializing = False
        If CachedPropertiesDict IsNot Nothing Then
            For Each prop As KeyValuePair(Of String, Object) In CachedPropertiesDict
                Functions.SetProperty(Me, prop.Key, prop.Value)
            Next
            ' Dropping the cache keeps a second EndInit from replaying the values again.
            CachedPropertiesDict = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Determines whether the Component is still initializing
    ''' </summary>
    Protected Function ObjectIsInitializing() As Boolean
        Return m_ObjectIsInitializing
    End Function

    ''' <summary>
    ''' Caches the property value if the component is initializing.
    ''' </summary>
    ''' <param name="propertyName">The name of the property</param>
    ''' <param name="propertyValue">The value of the property</param>
    ''' <returns>True if the property value was cached, false if the component is already initialized and the value has to be set now</returns>
    Protected Function WriteCacheProperty(propertyName As String, propertyValue As Object) As Boolean
        If ObjectIsInitializing() Then
            If CachedPropertiesDict Is Nothing Then CachedPropertiesDict = New StringDictionary(Of Object)
            CachedPropertiesDict.Add(propertyName, propertyValue)
            Return True
        End If
        Return False
    End Function

End Class

''' <summary>
''' Holds the wrapped object and its owning collection untyped. The generic subclass exposes typed
''' views of them.
''' </summary>
<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1012")>
Public MustInherit Class VB6ControlItemBase

    ' The inner VB.NET Object
    Friend [Object] As Object
    Friend Collection As Object

    Public MustOverride Property Key() As String

    Public MustOverride ReadOnly Property Index() As Short

End Class

<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1012")>
Public MustInherit Class VB6ControlItemBase(Of VB6Collection, NETObject) : Inherits VB6ControlItemBase

    ''' <summary>
    ''' Values go into the untyped base fields, which are the storage that the typed properties
    ''' below cast back.
    ''' </summary>
    Protected Sub New(netObject As NETObject, collection As VB6Collection)
        MyBase.Object = netObject
        MyBase.Collection = collection
    End Sub

    ''' <summary>
    ''' The Wrapped VB.NET object
    ''' </summary>
    Public Shadows ReadOnly Property [Object]() As NETObject
        Get
            ' This cast throws if Friend code replaced the field with an object of another type.
            Return CType(MyBase.Object, NETObject)
        End Get
    End Property

    Public Shadows ReadOnly Property Collection() As VB6Collection
        Get
            Return CType(MyBase.Collection, VB6Collection)
        End Get
    End Property

End Class
