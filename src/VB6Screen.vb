''' <summary>
''' The VB6 Screen object: the screen's size in twips, the active form and control, and the
''' mouse pointer shown over the whole program.
''' </summary>
<VB6Object("VB.Screen")> _
Public Class VB6Screen

    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    Private m_MouseIcon As Image

    ''' <summary>
    ''' Any value but vbDefault shows that pointer over every form, whatever their own.
    ''' </summary>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            m_MousePointer = value
            Dim cursor As Cursor = Cursors.Default
            VB6Utils.SetMouseCursor(value, m_MouseIcon, cursor)
            Application.UseWaitCursor = (value = VBRUN.MousePointerConstants.vbHourglass)
            Cursor.Current = cursor
        End Set
    End Property

    Public Property MouseIcon As Image
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Image)
            m_MouseIcon = value
        End Set
    End Property

    Public ReadOnly Property Width As Single
        Get
            Return Screen.PrimaryScreen.Bounds.Width * TwipsPerPixelX
        End Get
    End Property

    Public ReadOnly Property Height As Single
        Get
            Return Screen.PrimaryScreen.Bounds.Height * TwipsPerPixelY
        End Get
    End Property

    Public ReadOnly Property TwipsPerPixelX As Single
        Get
            Return VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True)
        End Get
    End Property

    Public ReadOnly Property TwipsPerPixelY As Single
        Get
            Return VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, False)
        End Get
    End Property

    Public ReadOnly Property ActiveForm As Form
        Get
            Return Form.ActiveForm
        End Get
    End Property

    Public ReadOnly Property ActiveControl As Control
        Get
            Dim frm As Form = Form.ActiveForm
            Return If(frm Is Nothing, Nothing, frm.ActiveControl)
        End Get
    End Property

End Class
