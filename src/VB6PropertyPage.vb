' A VB6UserControl subclass that keeps a caption and a changed flag as plain fields with no side
' effects, and builds a new selection collection on every read. The VB6Object attribute passes a
' pipe-separated list of members to ignore. Three protected events are declared for apply, edit
' and selection-change notifications.
Imports DorteTia.VB6Library.Events

<VB6Object("VB.PropertyPage", IgnoreMembers:="Caption|ClientHeight|ClientLeft|ClientTop|ClientWidth|ScaleWidth|ScaleHeight|")> _
<System.ComponentModel.DefaultEvent("Click")> _
Public Class VB6PropertyPage
    Inherits VB6UserControl

    Private m_Caption As String = ""
    ''' <summary>
    ''' The setter only stores the value, so changing Changed raises no event and triggers no
    ''' repaint.
    ''' </summary>
    Private m_Changed As Boolean

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public Property Caption() As String
        Get
            Return m_Caption
        End Get
        Set(ByVal value As String)
            m_Caption = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public Property Changed() As Boolean
        Get
            Return m_Changed
        End Get
        Set(ByVal value As Boolean)
            m_Changed = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public ReadOnly Property SelectedControls() As VB6SelectedControls
        Get
            ' A new instance is returned on every read, so two reads never yield the same object
            ' and nothing selected is stored on the page.
            Return New VB6SelectedControls
        End Get
    End Property

    ''' <summary>
    ''' Because these events are Protected, derived classes can attach handlers, but VB allows
    ''' RaiseEvent for them only inside this class.
    ''' </summary>
    Protected Event ApplyChanges As VB6EventHandler
    Protected Event EditProperty As VB6StringEventHandler
    Protected Event SelectionChanged As VB6EventHandler

End Class
