''' <summary>
''' Links a data field to a named property of a bound object, storing the field, format, key and
''' property name as plain values. Assigning Object also subscribes to the object's
''' BoundPropertyChanged event when it implements IVB6SimpleBoundClass. A change to the property
''' named by PropertyName then marks the binding as changed. The DBinding subclass inherits this
''' behavior unchanged.
''' </summary>
<VB6Object("MSBind.Binding")> _
Public Class VB6Binding

   Friend BindingCollection As VB6BindingCollection

   Private m_DataChanged As Boolean
   Private m_DataField As String
   Private m_DataFormat As Object
   Private m_Key As String
   Private m_Object As Object
   Private WithEvents BoundObject As IVB6SimpleBoundClass
   Private m_PropertyName As String

   Public Property DataChanged() As Boolean
      Get
         Return m_DataChanged
      End Get
      Set(ByVal Value As Boolean)
         m_DataChanged = Value
      End Set
   End Property

   Public Property DataField() As String
      Get
         Return m_DataField
      End Get
      Set(ByVal Value As String)
         m_DataField = Value
      End Set
   End Property

   Public Property DataFormat() As Object
      Get
         Return m_DataFormat
      End Get
      Set(ByVal value As Object)
         m_DataFormat = value
      End Set
   End Property

   Public Property Key() As String
      Get
         Return m_Key
      End Get
      Set(ByVal Value As String)
         m_Key = Value
      End Set
   End Property

   Public Property [Object]() As Object
      Get
         Return m_Object
      End Get
      Set(ByVal Value As Object)
         m_Object = Value
         ' TryCast yields Nothing for an object without the bound-class interface, which drops any
         ' earlier subscription, so later edits to that object no longer set DataChanged.
         Me.BoundObject = TryCast(Value, IVB6SimpleBoundClass)
      End Set
   End Property

   Public Property PropertyName() As String
      Get
         Return m_PropertyName
      End Get
      Set(ByVal Value As String)
         m_PropertyName = Value
      End Set
   End Property

   Private Sub BoundObject_BoundPropertyChanged(ByVal sender As Object, ByVal e As BoundPropertyChangedEventArgs) Handles BoundObject.BoundPropertyChanged
      ' Only the tracked property counts, and nothing here clears the flag, so DataChanged stays
      ' True until it is set False through its setter.
      If e.PropertyName = Me.PropertyName Then
         Me.DataChanged = True
      End If
   End Sub

End Class

<VB6Object("MSBind.DBinding")> _
<VB6Translate("VB6Binding", VB6WarningID.None)> _
Public Class VB6DBinding
   Inherits VB6Binding

End Class
