' A container control whose constructor sets a red background, and whose VB6-style Name, Index,
' Container and Parent members all pass through to the base Name or to VB6Utils helpers. None of
' them keeps state of its own: Index and Parent are read fresh on each access, and Container both
' reads and moves the control through VB6Utils.
Imports System.Windows.Forms

<System.ComponentModel.DefaultEvent("Click")> _
Public Class VB6Placeholder
    Inherits ContainerControl
    Implements IVB6Control

    Public Sub New()
        ' The red background is the only appearance set here, and it can be changed later through
        ' the inherited BackColor.
        Me.BackColor = Color.Red
    End Sub

    ''' <summary>
    ''' Overloads lets this property implement the interface member while it reads and writes the
    ''' same storage as the base Name.
    ''' </summary>
    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' The value is computed by VB6Utils on every read. The hidden, non-browsable
            ' attributes keep it out of designer code and the property grid.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            ' Both getter and setter go through VB6Utils, so a move done here is what the getter
            ' then reports.
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            ' Shadows hides Control.Parent only when called through this type; a Control-typed
            ' reference still gets the base Parent.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property
End Class
