' Wraps a ToolStripStatusLabel so it can be used through the VB6 status-bar Panel interface,
' translating each VB6 property to and from the label's own properties. Key and Index are resolved
' through the owning VB6Panels collection, and Left sums the widths of earlier panels in it.
' Widths pass through the parent control's scale conversion. Setting Style rewrites the text for
' key and date/time styles, greys an inactive lock key, then asks the parent control to check its
' timer.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms

<VB6Object("MSComctlLib.Panel", DefaultMember:="Text")>
Public Class VB6Panel
    Inherits VB6ControlItemBase(Of VB6Panels, ToolStripStatusLabel)

#Region "Fields"

    Private m_Key As String = ""
    ''' <summary>
    ''' The label has no panel style of its own, so the Style getter returns this stored value.
    ''' </summary>
    Private m_Style As MSComctlLib.PanelStyleConstants

#End Region

#Region "Constructor"

    Friend Sub New(ByVal item As ToolStripStatusLabel, ByVal collection As VB6Panels)
        ' The base class receives the label and collection first; then the label's existing Tag
        ' goes through VB6Utils.SplitAssignTagProperty and its result is stored back as the Tag.
        MyBase.New(item, collection)

        'Handle data stored in Tag
        item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
    End Sub

#End Region

#Region "Properties"

    Public Overrides Property Key As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            ' The collection decides the stored key; Key afterwards reports what it returns, not
            ' necessarily value itself.
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Overrides ReadOnly Property Index As Short
        Get
            ' Asked of the collection on every read, so it follows reordering or removal without a
            ' cached copy.
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Property Alignment As MSComctlLib.PanelAlignmentConstants
        Get
            ' Nine ContentAlignment values collapse into three: the left column gives sbrLeft, the
            ' center column sbrCenter, and everything else sbrRight.
            Select Case [Object].TextAlign
                Case Drawing.ContentAlignment.BottomLeft, Drawing.ContentAlignment.MiddleLeft, Drawing.ContentAlignment.TopLeft
                    Return MSComctlLib.PanelAlignmentConstants.sbrLeft
                Case Drawing.ContentAlignment.BottomCenter, Drawing.ContentAlignment.MiddleCenter, Drawing.ContentAlignment.TopCenter
                    Return MSComctlLib.PanelAlignmentConstants.sbrCenter
                Case Else
                    Return MSComctlLib.PanelAlignmentConstants.sbrRight
            End Select
        End Get
        Set(ByVal value As MSComctlLib.PanelAlignmentConstants)
            ' Text is always vertically centred; left and center keep the image at the left before
            ' the text, while right puts text before a right-aligned image. Other values raise an
            ' invalid property value error.
            Select Case value
                Case MSComctlLib.PanelAlignmentConstants.sbrLeft
                    [Object].TextAlign = Drawing.ContentAlignment.MiddleLeft
                    [Object].ImageAlign = Drawing.ContentAlignment.MiddleLeft
                    [Object].TextImageRelation = TextImageRelation.ImageBeforeText
                Case MSComctlLib.PanelAlignmentConstants.sbrCenter
                    [Object].TextAlign = Drawing.ContentAlignment.MiddleCenter
                    [Object].ImageAlign = Drawing.ContentAlignment.MiddleLeft
                    [Object].TextImageRelation = TextImageRelation.ImageBeforeText
                Case MSComctlLib.PanelAlignmentConstants.sbrRight
                    [Object].TextAlign = Drawing.ContentAlignment.MiddleRight
                    [Object].ImageAlign = Drawing.ContentAlignment.MiddleRight
                    [Object].TextImageRelation = TextImageRelation.TextBeforeImage
                Case Else
                    VB6Errors.InvalidPropertyValue()
            End Select
        End Set
    End Property

    Public Property AutoSize As MSComctlLib.PanelAutoSizeConstants
        Get
            If (Not [Object].AutoSize) Then
                Return MSComctlLib.PanelAutoSizeConstants.sbrNoAutoSize
            Else
                Return MSComctlLib.PanelAutoSizeConstants.sbrContents
            End If
        End Get
        Set(ByVal value As MSComctlLib.PanelAutoSizeConstants)
            ' sbrSpring and sbrContents both just switch AutoSize on, so after setting sbrSpring
            ' the getter reports sbrContents.
            Select Case value
                Case MSComctlLib.PanelAutoSizeConstants.sbrNoAutoSize
                    [Object].AutoSize = False
                Case MSComctlLib.PanelAutoSizeConstants.sbrSpring,
                     MSComctlLib.PanelAutoSizeConstants.sbrContents
                    [Object].AutoSize = True
                Case Else
                    VB6Errors.InvalidPropertyValue()
            End Select
        End Set
    End Property

    Public Property Bevel As MSComctlLib.PanelBevelConstants
        Get
            ' Flat reads as no bevel and any raised style as sbrRaised; every other style,
            ' including the sunken one that sbrInset sets, reads as sbrInset.
            Select Case [Object].BorderStyle
                Case Border3DStyle.Flat
                    Return MSComctlLib.PanelBevelConstants.sbrNoBevel
                Case Border3DStyle.Raised, Border3DStyle.RaisedInner, Border3DStyle.RaisedOuter
                    Return MSComctlLib.PanelBevelConstants.sbrRaised
                Case Else
                    Return MSComctlLib.PanelBevelConstants.sbrInset
            End Select
        End Get
        Set(ByVal value As MSComctlLib.PanelBevelConstants)
            Select Case value
                Case MSComctlLib.PanelBevelConstants.sbrInset
                    ' BorderSides is set with BorderStyle because the label draws its border only
                    ' on the listed sides; sbrNoBevel clears them.
                    [Object].BorderStyle = Border3DStyle.SunkenOuter
                    [Object].BorderSides = ToolStripStatusLabelBorderSides.All

                Case MSComctlLib.PanelBevelConstants.sbrRaised
                    [Object].BorderStyle = Border3DStyle.RaisedOuter
                    [Object].BorderSides = ToolStripStatusLabelBorderSides.All

                Case MSComctlLib.PanelBevelConstants.sbrNoBevel
                    [Object].BorderStyle = Border3DStyle.Flat
                    [Object].BorderSides = ToolStripStatusLabelBorderSides.None

                Case Else
                    VB6Errors.InvalidPropertyValue()
            End Select
        End Set
    End Property

    Public Property Left As Single
        Get
            ' Assigning to the property name sets the result; the loop adds the widths of all
            ' earlier panels, with Collection indexed from 1. For Index 3 this is
            ' Collection(1).Width + Collection(2).Width; for Index 1 the loop never runs and Left
            ' is 0.
            Left = 0.0!

            For i As Integer = 1 To Index - 1
                Left += Collection(i).Width
            Next
        End Get
        Set
            ' Left is derived from other panels' widths, so assigning it raises a read-only
            ' property error.
            VB6Errors.ReadOnlyProperty()
        End Set
    End Property

    Public Property Width As Single
        Get
            ' The label's Width is whole pixels; both accessors convert through the parent
            ' control's X scale, so a value written and read back may differ by rounding.
            Return VB6Utils.FromPixelX(Collection.ParentControl, [Object].Width, True)
        End Get
        Set
            [Object].Width = VB6Utils.ToPixelX(Collection.ParentControl, Value, True)
        End Set
    End Property

    Public Property MinWidth As Single
        Get
            ' Uses the same label width as Width, so setting MinWidth resizes the panel and no
            ' separate minimum exists.
            Return Width
        End Get
        Set(value As Single)
            Width = value
        End Set
    End Property

    Public Property Enabled As Boolean
        Get
            Return [Object].Enabled
        End Get
        Set
            [Object].Enabled = Value
        End Set
    End Property

    Public Property Text As String
        Get
            Return [Object].Text
        End Get
        Set(value As String)
            [Object].Text = value
        End Set
    End Property

    Public Property Tag As Object
        Get
            Return [Object].Tag
        End Get
        Set(value As Object)
            [Object].Tag = value
        End Set
    End Property

    Public Property ToolTipText As String
        Get
            Return [Object].ToolTipText
        End Get
        Set
            [Object].ToolTipText = Value
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return [Object].Visible
        End Get
        Set
            [Object].Visible = Value
        End Set
    End Property

    Public Property Picture As Drawing.Image
        Get
            Return [Object].Image
        End Get
        Set(value As Drawing.Image)
            [Object].Image = value
        End Set
    End Property

    Public Property Style As MSComctlLib.PanelStyleConstants
        Get
            Return m_Style
        End Get
        Set(value As MSComctlLib.PanelStyleConstants)
            ' sbrKana is stored and applied as sbrText, so the getter never returns sbrKana.
            If (value = MSComctlLib.PanelStyleConstants.sbrKana) Then
                value = MSComctlLib.PanelStyleConstants.sbrText
            End If

            m_Style = value

            ' Starts True so text, date and time styles restore the default colour below; only the
            ' four key styles can make it False.
            Dim keyEnabled As Boolean = True
            Select Case value
                Case MSComctlLib.PanelStyleConstants.sbrCaps
                    [Object].Text = "CAPS"
                    keyEnabled = My.Computer.Keyboard.CapsLock
                Case MSComctlLib.PanelStyleConstants.sbrNum
                    [Object].Text = "NUM"
                    keyEnabled = My.Computer.Keyboard.NumLock
                Case MSComctlLib.PanelStyleConstants.sbrScrl
                    [Object].Text = "SCRL"
                    keyEnabled = My.Computer.Keyboard.ScrollLock
                Case MSComctlLib.PanelStyleConstants.sbrIns
                    [Object].Text = "INS"
                    ' My.Computer.Keyboard exposes Caps, Num and Scroll Lock but no Insert state,
                    ' hence the separate API wrapper.
                    keyEnabled = APIWrappers.GetInsKeyState()
                Case MSComctlLib.PanelStyleConstants.sbrDate
                    ' Date and time text is taken once, when Style is set, in the current
                    ' culture's short format.
                    [Object].Text = Date.Now.ToShortDateString()
                Case MSComctlLib.PanelStyleConstants.sbrTime
                    [Object].Text = Date.Now.ToShortTimeString()
            End Select

            ' This setter sets GrayText for an inactive key and otherwise restores the default ForeColor.
            If (Not keyEnabled) Then
                [Object].ForeColor = Drawing.SystemColors.GrayText
            Else
                [Object].ResetForeColor()
            End If

            ' Called after every style change, including plain text styles.
            Collection.ParentControl.CheckTimer()
        End Set
    End Property

#End Region

End Class
