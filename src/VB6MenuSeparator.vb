' Represents a VB6 menu entry with a dash caption as a real ToolStripSeparator, with the same
' Name, Index, Parent and Caption members as VB6Menu through IVB6Component. Parent reuses
' VB6Menu.GetMenuParent, which looks only at the owning strip for an item that isn't a VB6Menu. It
' returns a hosting VB6UserControl first, then the strip's form, and otherwise Nothing. Caption
' always reads back a dash.
Imports System.ComponentModel
Imports System.Windows.Forms

<VB6Object("VB.Menu***", DefaultMember:="Enabled", IgnoreMembers:="WindowList")> _
Public Class VB6MenuSeparator
    Inherits ToolStripSeparator
    Implements IVB6Component

#Region "properties and methods"

    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Menu.GetMenuParent(Me)
        End Get
    End Property

    ' this always returns the "-" string, but any assignment is ignored
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Caption() As String
        Get
            Return "-"
        End Get
        Set(ByVal newText As String)
            ' ignore the new caption
        End Set
    End Property

#End Region

End Class
