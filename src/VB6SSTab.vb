Imports System.ComponentModel
Imports System.Drawing
Imports DorteTia.VB6Library.Events
Imports System.Windows.Forms

''' <summary>
''' An emulation of the VB6 SSTab control.
''' </summary>
<VB6Object("TabDlg.SSTab", IgnoreMembers:="Tabs|TabHeight|Tab\(.+|TabCaption\(.+|TabPicture\(.+", DefaultMember:="Tab")>
<DefaultEvent("DblClick")>
Public Class VB6SSTab
    Inherits TabControl
    Implements IVB6Control
    Implements IVB6ControlContainer
    Implements ISupportInitialize
    Implements IVB6CopyProperties

#Region "Initialization"

    ''' <summary>
    ''' BackColor is overridden to only store a value, so the system control colour must be
    ''' written to the base property to reach the rendered control.
    ''' </summary>
    Public Sub New()
        SizeMode = TabSizeMode.FillToRight
        Multiline = True
        ShowToolTips = True
        MyBase.BackColor = SystemColors.Control
    End Sub

#End Region

#Region "SupportInitialize support"

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ''' <summary>
    ''' Controls on every tab except the selected one are shifted 75000 twips to the left. Each
    ''' page's controls then sit where they would be for a hidden tab, and the first
    ''' OnSelectedIndexChanged restores the right page.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' adjust the Left property of the invisible tabs (VB automatically moves invisible controls outside of the visible area)
        If VB6Utils.IsDesignMode Then Exit Sub
        ' This must be recorded before any selection change, because OnSelectedIndexChanged
        ' uses it to know which page's controls to push off screen.
        previousSelectedIndex = SelectedIndex
        Dim pageIndex As Integer
        For pageIndex = 0 To TabPages.Count - 1
            If pageIndex <> SelectedIndex Then
                AdjustLeftProperty(pageIndex, -75000)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This is true while the control has no form ancestor, for example before it is parented
    ''' during construction.
    ''' </summary>
    Protected Friend Function ObjectIsInitializing() As Boolean
        Return FindForm() Is Nothing
    End Function

#End Region

#Region "IVB6ControlContainer members"

    ''' <summary>
    ''' This container always reports twips, and assigning a different value has no effect.
    ''' </summary>
    Private Property ScaleMode As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return VBRUN.ScaleModeConstants.vbTwips
        End Get
        Set(value As VBRUN.ScaleModeConstants)
        End Set
    End Property

    ''' <summary>
    ''' In design mode the value is returned unchanged. A negative scale argument means the
    ''' container's own scale, which is always twips here.
    ''' </summary>
    Private Function ScaleX(width As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        If DesignMode Then Return width
        If fromScale < 0 Then fromScale = Me.ScaleMode
        If toScale < 0 Then toScale = Me.ScaleMode
        ' The value is divided by the source ratio and multiplied by the target ratio. With
        ' ratios of 15 and 1, 1500 yields 100.
        Return width / VB6Utils.UnitToPixelRatio(fromScale, True) * VB6Utils.UnitToPixelRatio(toScale, True)
    End Function

    Private Function ScaleY(height As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        If DesignMode Then Return height
        If fromScale < 0 Then fromScale = Me.ScaleMode
        If toScale < 0 Then toScale = Me.ScaleMode
        Return height / VB6Utils.UnitToPixelRatio(fromScale, False) * VB6Utils.UnitToPixelRatio(toScale, False)
    End Function

    Private Function AllocateGraphics(Optional defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        Return Nothing
    End Function

    Private Sub ReleaseGraphics(gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
    End Sub

    Private Sub Invalidate() Implements IVB6ControlContainer.Invalidate
    End Sub

    Friend Function ToPixelsX(x As Single, Optional isSize As Boolean = False) As Integer
        ' The scale argument 3 is passed as the target. CInt rounds half-way values to the
        ' nearest even integer.
        Return CInt(ScaleX(x, , 3))
    End Function

    Private Function ToPixelsX1(x As Single, Optional isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        Return ToPixelsX(x, isSize)
    End Function

    Friend Function ToPixelsY(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer
        Return CInt(ScaleY(y, , 3))
    End Function

    Private Function ToPixelsY1(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return ToPixelsY(y, isSize, ignoreMenu)
    End Function

    Friend Function FromPixelsX(x As Integer, Optional isSize As Boolean = False) As Single
        ' The scale argument 3 is passed here as the source, so this is the inverse of
        ' ToPixelsX.
        Return ScaleX(x, 3)
    End Function

    Private Function FromPixelsX1(x As Integer, Optional isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return FromPixelsX(x, isSize)
    End Function

    Friend Function FromPixelsY(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single
        Return ScaleY(y, 3)
    End Function

    Private Function FromPixelsY1(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return FromPixelsY(y, isSize, ignoreMenu)
    End Function

#End Region

#Region "IVB6CopyProperties members"

    Public Sub CopyFrom(control As Object) Implements IVB6CopyProperties.CopyFrom
        ' CType throws InvalidCastException for an object of another type. Only a Nothing
        ' argument reaches the early exit.
        Dim sstab As VB6SSTab = CType(control, VB6SSTab)
        If sstab Is Nothing Then Exit Sub

        ' copy all properties
        VB6Utils.CopyProperties(sstab, Me)

        ' add tabs
        Dim newTab As TabPage
        For Each oldTab As TabPage In sstab.TabPages
            newTab = CreateTabPage()
            newTab.Text = oldTab.Text
        Next
    End Sub

#End Region

#Region "VB6 properties that are not supported by this control"

#Region "Tab"

    ''' <summary>
    ''' Returns or sets the index of the active tab, which corresponds to the index of the tab's Tag and ToolTipText properties. Not available in design mode.
    ''' </summary>
    ''' <value>A valid index in the range 0 to Tabs - 1</value>
    ''' <returns>The index of the tab</returns>
    ''' <remarks>You can change which tab in the Tabs collection is active. When the user clicks a tab in the SSTab control, the Tab property changes.
    ''' <P>If you try to set the Tab property to a value outside the range of your current tabs, you get an Invalid Property Value error.</P>
    ''' <P>If you try to set the Tab property to a disabled or invisible tab, the Tab property automatically sets to the highest enabled and visible tab number. For example, if you set the Tab property to 2, and Tab number 2 is disabled or invisible, then the Tab property changes to 1. If tabs 0 and 1 are also disabled, then, in this example, the Tab property changes to 3 if tab 3 is enabled and visible.</P></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Tab() As Short
        Get
            Return CShort(SelectedIndex)
        End Get
        Set(ByVal value As Short)
            If value < 0 OrElse value >= TabPages.Count Then VB6Errors.InvalidPropertyValue(Nothing)
            SelectedIndex = value
        End Set
    End Property

#End Region

#Region "Tabs"

    ''' <summary>
    ''' Returns or sets the number of tabs in the array of Tabs. Not available in design mode.
    ''' </summary>
    ''' <value>Number of tabs</value>
    ''' <returns>The number of tabs</returns>
    ''' <remarks>When you increment the Tabs property, new tabs are added after the last tab. The caption of the new tabs are automatically set to Tab x, where x is the index of the tab. When you decrement the Tabs property, tabs are removed starting at the last tab.</remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Tabs() As Short
        Get
            Return CShort(TabPages.Count)
        End Get
        Set(ByVal value As Short)
            ' Pages are added or removed one at a time from the end until the count matches. A
            ' negative value removes every page and then RemoveAt(-1) raises
            ' ArgumentOutOfRangeException.
            While value <> TabPages.Count
                If value < TabPages.Count Then
                    ' delete one item
                    TabPages.RemoveAt(TabPages.Count - 1)
                Else
                    ' add one item
                    CreateTabPage()
                End If
            End While
        End Set
    End Property

    ''' <summary>
    ''' New pages take the colours stored through the BackColor and ForeColor overrides rather
    ''' than the control's rendered colours.
    ''' </summary>
    Private Function CreateTabPage() As TabPage
        Dim newTab As New TabPage
        newTab.BackColor = m_BackColor
        newTab.ForeColor = m_ForeColor
        ' The count is read before the Add, so the caption carries the new page's own index.
        ' With 2 existing pages the new one is captioned "Tab 2".
        newTab.Text = "Tab " & CStr(TabPages.Count)
        TabPages.Add(newTab)
        Return newTab
    End Function

#End Region

#Region "Caption"

    ''' <summary>
    ''' Returns or sets the caption for the currently active tab. (Not available in design mode; use TabCaption instead.)
    ''' </summary>
    ''' <value>The caption of the tab</value>
    ''' <returns>The caption of the specified tab</returns>
    ''' <remarks>Use the Caption property to add text to tabs after setting the Tabs property to the desired number of tabs.
    ''' <P>The corresponding VB6 property is always readable and writable if the SSTab control is empty (Tabs = 0). If the SSTab control contains tabs (Tabs > 0), the property is read-only in break mode and in projects compiled in VB.</P></remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Caption As String
        Get
            ' This goes through the currently selected page. With no tabs SelectedIndex is -1
            ' and the lookup throws.
            Return TabCaption(CShort(SelectedIndex))
        End Get
        Set(ByVal value As String)
            TabCaption(CShort(SelectedIndex)) = Functions.FilterAmpersands(value)
        End Set
    End Property

#End Region

#Region "TabCaption"

    ''' <summary>
    ''' Returns or sets the caption for each tab in the control. Not available in design mode.
    ''' </summary>
    ''' <param name="index">A valid index in the range 0 to Tabs - 1</param>
    ''' <value>The caption of the specified tab</value>
    ''' <returns>The caption of the specified tab</returns>
    ''' <remarks>Use the TabCaption property to add text to tabs after setting the Tabs property to the desired number of tabs.
    ''' <P>The corresponding VB6 property is always readable and writable if the SSTab control is empty (Tabs = 0). If the SSTab control contains tabs (Tabs > 0), the property is read-only in break mode and in projects compiled in VB.</P></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Default Public Property TabCaption(ByVal index As Short) As String
        Get
            ' An index outside 0 to Tabs - 1 makes the TabPages indexer throw.
            Return TabPages(index).Text
        End Get
        Set(ByVal value As String)
            TabPages(index).Text = Functions.FilterAmpersands(value)
        End Set
    End Property

#End Region

#Region "TabOrientation"

    ''' <summary>
    ''' Returns or sets the alignment of the tabs in the SSTab control. Not available in design mode.
    ''' </summary>
    ''' <value>One of the members of TabDlg.TabOrientationConstants</value>
    ''' <returns>One of the members of TabDlg.TabOrientationConstants</returns>
    ''' <remarks>In design mode, set the TabOrientation property by clicking on the SSTab control, and then pressing Alt+t. Use the TabOrientation property when you want to change the tab orientation at run time or change multiple properties at design time.</remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TabOrientation() As TabDlg.TabOrientationConstants
        Get
            ' Alignment values not listed here read as Top. The setter likewise maps any
            ' unrecognised constant to Top, so the two directions agree.
            Select Case Alignment
                Case TabAlignment.Bottom
                    Return TabDlg.TabOrientationConstants.ssTabOrientationBottom
                Case TabAlignment.Left
                    Return TabDlg.TabOrientationConstants.ssTabOrientationLeft
                Case TabAlignment.Right
                    Return TabDlg.TabOrientationConstants.ssTabOrientationRight
                Case Else
                    Return TabDlg.TabOrientationConstants.ssTabOrientationTop
            End Select
        End Get
        Set(ByVal value As TabDlg.TabOrientationConstants)
            Select Case value
                Case TabDlg.TabOrientationConstants.ssTabOrientationBottom : Alignment = TabAlignment.Bottom
                Case TabDlg.TabOrientationConstants.ssTabOrientationLeft : Alignment = TabAlignment.Left
                Case TabDlg.TabOrientationConstants.ssTabOrientationRight : Alignment = TabAlignment.Right
                Case Else : Alignment = TabAlignment.Top
            End Select
        End Set
    End Property

#End Region

#Region "BackColor/ForeColor"

    <VB6Annotation(WarningID:=VB6WarningID.SSTab_BackColor)>
    <Obsolete("The BackColor and ForeColor properties aren't supported.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Overrides Property BackColor As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            m_BackColor = value
        End Set
    End Property
    Private m_BackColor As Color = VBMigrationStudio_SupportMethods.FromOleColor6(&H8000000F)

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.SSTab_BackColor)>
    <Obsolete("The BackColor and ForeColor properties aren't supported.")>
    <Browsable(False)>
    Public Overrides Property ForeColor As Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal value As Color)
            m_ForeColor = value
        End Set
    End Property
    Private m_ForeColor As Color = Color.Black

#End Region

#Region "Rows"

    ''' <summary>
    ''' Returns the number of rows currently displayed on the control. Not available in design mode.
    ''' </summary>
    ''' <value>A read-only property</value>
    ''' <returns>The number of rows currently displayed</returns>
    ''' <remarks>Use the Rows property in conjunction with the TabsPerRow property to control the appearance of the SSTab control.</remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Rows As Short
        Get
            ' This reflects the base control's current row layout, so it changes with
            ' Multiline, size and tab count.
            Return CShort(MyBase.RowCount)
        End Get
    End Property

#End Region

#Region "TabHeight"

    ''' <summary>
    ''' Returns or sets the height for the tabs on the SSTab control. Not available in design mode.
    ''' </summary>
    ''' <value>The height of the tab.</value>
    ''' <returns>The height of the tab</returns>
    ''' <remarks>The value of this property depends on the TabOrientation property setting.</remarks>
    <Category("Appearance"), Localizable(True)>
    Public Property TabHeight() As Single
        Get
            ' Only the height component of ItemSize is converted. The width, which TabMaxWidth
            ' controls, is kept unchanged on set.
            Return VB6Utils.FromPixelY(Me, MyBase.ItemSize.Height, True, False)
        End Get
        Set(ByVal value As Single)
            Dim height As Integer = VB6Utils.ToPixelY(Me, value, True, False)
            MyBase.ItemSize = New Size(MyBase.ItemSize.Width, height)
        End Set
    End Property

#End Region

#Region "TabMaxWidth"

    ''' <summary>
    ''' Returns or sets the maximum width that an individual tab can use. Not available in design mode.
    ''' </summary>
    ''' <value>The maximum width, expressed in the same units as the containing form.</value>
    ''' <returns>The maximum width, expressed in the same units as the containing form.</returns>
    ''' <remarks><P>The TabMaxWidth property only applies if the Style property's setting is TabDlg.StyleConstants.ssStyleTabbedDialog.</P>
    ''' <P>The SSTab control ensures a minimum tab size by automatically adjusting the TabMaxWidth if the width of the tab is too small to display the entire caption. This can occur if the SSTab control is too small to display several tabs on one row.</P></remarks>
    <Category("Appearance"), Localizable(True)>
    Public Property TabMaxWidth() As Single
        Get
            Return m_TabMaxWidth
        End Get
        Set(ByVal value As Single)
            ' The value is always stored, but ItemSize width changes only when the value is
            ' nonzero and Style is the tabbed-dialog style. Changing Style afterwards does not
            ' reapply a stored width.
            m_TabMaxWidth = value
            If value <> 0 AndAlso m_Style = TabDlg.StyleConstants.ssStyleTabbedDialog Then
                MyBase.ItemSize = New Size(VB6Utils.ToPixelX(Me, value, True), MyBase.ItemSize.Height)
            End If
        End Set
    End Property
    Private m_TabMaxWidth As Single = 0

#End Region

#Region "Style"

    ''' <summary>
    ''' Returns or sets a value that determines if tabs are displayed in TabbedDialog or Windows 95 Property page style. Not available in design mode.
    ''' </summary>
    <Obsolete("The Style property isn't supported. This replacement property approximates the expected behavior by setting the TabControl.SizeMode property."),
        VB6Annotation(WarningID:=VB6WarningID.SSTab_Style), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Style() As TabDlg.StyleConstants
        Get
            Return m_Style
        End Get
        Set(ByVal value As TabDlg.StyleConstants)
            ' The tabbed-dialog style needs Fixed sizing for ItemSize, and so TabMaxWidth, to
            ' take effect. Every other style uses Normal sizing. The constructor sets
            ' FillToRight and the field defaults to the tabbed-dialog style, so SizeMode
            ' matches Style only after Style has been assigned.
            m_Style = value
            If value = TabDlg.StyleConstants.ssStyleTabbedDialog Then
                MyBase.SizeMode = TabSizeMode.Fixed
            Else
                MyBase.SizeMode = TabSizeMode.Normal
            End If
        End Set
    End Property
    Private m_Style As TabDlg.StyleConstants = TabDlg.StyleConstants.ssStyleTabbedDialog

#End Region

#Region "TabsPerRow"

    ''' <summary>
    ''' Returns or sets the number of tabs per row.
    ''' </summary>
    ''' <remarks>If you try to set the TabsPerRow property to a value less than 2 or greater than the value of the Tabs property, you get an error.</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.SSTab_TabsPerRow),
        Obsolete("The TabsPerRows property isn't supported. This replacement property approximates the expected behavior by setting the TabControl.MultiLine property."),
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TabsPerRow() As Short
        Get
            Return m_TabsPerRow
        End Get
        Set(ByVal value As Short)
            ' Multiline is evaluated against the page count at the moment of assignment.
            ' Adding or removing tabs later does not recompute it, and the default of 3 is
            ' never applied to Multiline by itself.
            m_TabsPerRow = value
            MyBase.Multiline = (value > MyBase.TabPages.Count)
        End Set
    End Property
    Private m_TabsPerRow As Short = 3

#End Region

#Region "Picture/TabPicture/TabEnabled/TabVisible"

    ''' <summary>
    ''' Returns or sets the picture that is displayed on a tab of the SSTab control. Not available in design mode.
    ''' </summary>
    ''' <value>The image to assign to the Picture property.</value>
    ''' <returns>The object reference to the image</returns>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The Picture property isn't supported. This replacement property always returns Nothing; assigning a non-Nothing value throws an exception."),
        VB6Annotation(WarningID:=VB6WarningID.SSTab_Picture)>
    Public Overloads Property Picture As Image
        Get
            ' The getter is constant and the setter raises only for a value other than the
            ' default. Migrated code that assigns the default keeps working.
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The Picture property isn't supported. This replacement property always returns Nothing; assigning a non-Nothing value throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the picture that is displayed on the specified tab of the SSTab control. Not available in design mode.
    ''' </summary>
    ''' <param name="index">Index number of the tab in the range 0 to Tabs - 1.</param>
    ''' <value>The object reference to the image for the specified tab.</value>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <Obsolete("The TabPicture property isn't supported. This replacement property always returns Nothing; assigning a non-Nothing value throws an exception.")>
    Public Property TabPicture(ByVal index As Short) As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The TabPicture property isn't supported. This replacement property always returns Nothing; assigning a non-Nothing value throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets a value that determines if the specified tab is enabled or disabled. Not available in design mode.
    ''' </summary>
    ''' <param name="index">A valid index in the range 0 to Tabs - 1</param>
    ''' <value>
    ''' <para><B>True</B> Tab index is enabled. (Default)</para>
    ''' <para><B>False</B> Tab index is disabled.</para></value>
    ''' <returns>
    ''' <para><B>True</B> Tab index is enabled. (Default)</para>
    ''' <para><B>False</B> Tab index is disabled.</para></returns>
    ''' <remarks>If a user clicks a disabled tab, you get no response from the SSTab control.
    ''' <P>If a tab is disabled, the appearance of the tab changes, and the controls on the tab appear unavailable (depending on the characteristics of the controls).</P></remarks>
    <Obsolete("The TabEnabled property isn't supported. This replacement property always returns True; assigning a False value throws an exception."), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TabEnabled(ByVal index As Short) As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Only False raises, and True is always accepted since every tab is reported as
            ' enabled.
            If value = False Then
                VB6Errors.UnsupportedMember(Me, "The TabEnabled property isn't supported. This replacement property always returns True; assigning a False value throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Specifies whether a tab is visible or hidden.
    ''' </summary>
    ''' <param name="index">Tab of the control that you want to specify as visible or hidden. The value can be any integer from 0 to the value of  the Tabs property minus 1.</param>
    ''' <remarks><para><B>True</B> The tab and all its controls are visible/displayed.</para><para><B>False</B> The tab and all its  controls are hidden.</para></remarks>
    <VB6Annotation(WarningID:=VB6WarningID.SSTab_Style), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TabVisible(ByVal index As Short) As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Only False raises, and every tab is always reported as visible.
            If value = False Then
                VB6Errors.UnsupportedMember(Me, "The TabVisible property isn't supported. This replacement property always returns True; assigning a False value throws an exception.")
            End If
        End Set
    End Property

#End Region

#Region "ShowFocusRect"

    ''' <summary>
    ''' Determines whether the focus indicators on tabs are shown in SSTab controls.
    ''' </summary>
    ''' <remarks><B>True</B> Show focus rectangle (Default).<B>False</B> Don't show focus rectangle.</remarks>
    <Obsolete("The ShowFocusRect property isn't supported. This replacement property always returns True; assigning a False value throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.SSTab_ShowFocusRect), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ShowFocusRect() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            If value = False Then
                VB6Errors.UnsupportedMember(Me, "The ShowFocusRect property isn't supported. This replacement property always returns True; assigning a False value throws an exception.")
            End If
        End Set
    End Property

#End Region

#Region "WordWrap"

    ''' <summary>
    ''' Determines whether the caption of tabs is wrapped and displayed on multiple lines or displayed in one line.
    ''' </summary>
    ''' <value>Set the WordWrap property to <B>True</B> to allow tab captions to be displayed on multiple lines.<B>False</B> (Default) Causes captions to be displayed on one line.</value>
    ''' <returns>Set the WordWrap property to <B>True</B> to allow tab captions to be displayed on multiple lines.<B>False</B> (Default) Causes captions to be displayed on one line.</returns>
    ''' <remarks>The SSTab control determines the height of the tab based on the number of lines in the tab caption.</remarks>
    <Obsolete("The WordWrap property isn't supported. This replacement property always returns False; assigning a True value throws an exception."),
    Browsable(False), VB6Annotation(WarningID:=VB6WarningID.SSTab_WordWrap), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property WordWrap() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Only True raises, while assigning False is accepted because captions are always
            ' on one line.
            If value = True Then
                VB6Errors.UnsupportedMember(Me, "The WordWrap property isn't supported. This replacement property always returns False; assigning a True value throws an exception.")
            End If
        End Set
    End Property

#End Region

#End Region

#Region "Internal stuff"

    ''' <summary>
    ''' This cached list is rebuilt through VB6Utils.GetTransparentControls from Controls.
    ''' </summary>
    Private m_TransparentControls As List(Of Control)
    Protected Friend Property TransparentControls As List(Of Control) Implements IVB6ControlContainer.TransparentControls
        Get
            Return VB6Utils.GetTransparentControls(m_TransparentControls, Me.Controls)
        End Get
        Set(ByVal value As List(Of Control))
            m_TransparentControls = value
        End Set
    End Property

    ''' <summary>
    ''' The cache is dropped only when a VB6Image or VB6Label is added or removed, so it is
    ''' never reused after those controls change. Other control types leave it intact.
    ''' </summary>
    Private Sub ControlAdded_Handler(sender As Object, e As ControlEventArgs) Handles MyBase.ControlAdded, MyBase.ControlRemoved
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then m_TransparentControls = Nothing
    End Sub
#End Region

#Region "IVB6Component members"

    Overloads Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

#End Region

#Region "IVB6Control members"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument and is replaced by the current value in
    ''' container units. An explicit Single.MinValue therefore also keeps the current value. All
    ''' four values are converted to pixels and applied in one SetBounds call.
    ''' </summary>
    Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Zero brings the control to the front, and any other value sends it to the back.
        If position = 0 Then BringToFront() Else SendToBack()
    End Sub

    <Browsable(False)>
    <DefaultValue(GetType(TabDlg.MousePointerConstants), "0")>
    Property MousePointer() As TabDlg.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As TabDlg.MousePointerConstants)
            ' The cursor is computed from the new pointer and the current icon before the
            ' field is stored. MouseIcon does the same with the current pointer, so each
            ' setter sees the other's latest value.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    Private m_MousePointer As TabDlg.MousePointerConstants = TabDlg.MousePointerConstants.ssDefault

    <Browsable(False), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), DefaultValue(GetType(Bitmap), Nothing)>
    Public Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Bitmap

    Public Shadows Event Click As VB6ByrefShortEventHandler

    ''' <summary>
    ''' The order matters here. The base class runs first, then controls on the previous page
    ''' are pushed off screen and those on the new page are brought back. The old index is
    ''' captured before previousSelectedIndex is updated, so Click receives the tab that was
    ''' active before the change.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)

        ' validate instance state
        If VB6Utils.IsDesignMode Then Exit Sub

        ' reset Left property for tabs that may have have become invisible
        AdjustLeftProperty(previousSelectedIndex, -75000)
        AdjustLeftProperty(SelectedIndex, 75000)

        ' fire the event
        Dim oldIndex As Int16 = CShort(previousSelectedIndex)
        previousSelectedIndex = SelectedIndex
        ' The event is raised after the layout change, so handlers already see the new page's
        ' controls in place.
        VB6ByrefShortEventDispatcher.Raise(Me, "Click", oldIndex)
    End Sub

    Private previousSelectedIndex As Integer
    ''' <summary>
    ''' Moves every control on one page horizontally by deltaLeft twips, converted to pixels
    ''' with integer division. With 15 twips per pixel, 75000 becomes 5000 pixels, so a control
    ''' at Left 20 on a page that is being hidden moves to -4980 and later returns to 20.
    ''' Indexes that are negative or past the last page, such as -1 when nothing is selected,
    ''' are ignored.
    ''' </summary>
    Private Sub AdjustLeftProperty(pageIndex As Integer, deltaLeft As Integer)
        ' change the Left property by accounting for TwipsPerPixelX ratio
        If pageIndex >= 0 AndAlso pageIndex < TabPages.Count Then
            Dim tp As TabPage = TabPages(pageIndex)
            deltaLeft \= CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX())
            For Each ctl As Control In tp.Controls
                ' The -1000 pixel threshold makes the shift idempotent. A negative delta only
                ' moves controls that are still on screen, and a positive delta only moves
                ' controls that are already off screen, so repeating a call never pushes a
                ' control twice as far.
                If (ctl.Left > -1000 AndAlso deltaLeft < 0) OrElse (ctl.Left < -1000 AndAlso deltaLeft > 0) Then ctl.Left += deltaLeft
            Next
        End If
    End Sub

    Public Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        ' The legacy event is raised after the base class, so Windows Forms handlers run
        ' first. The same order is used for all mouse, key, focus and drag overrides below.
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    ReadOnly Property hWnd As Integer
        Get
            ' Reading this creates the window handle if needed. IntPtr.ToInt32 throws
            ' OverflowException when a 64-bit handle does not fit in 32 bits.
            Return MyBase.Handle.ToInt32
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Shadows Event KeyDown As VB6KeyEventHandler
    ''' <summary>
    ''' Only KeyCode is passed, and it excludes modifier flags, so handlers here receive no
    ''' shift state.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' dispatch the event
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Sub SetFocus()
        Focus()
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Public Event Validate As VB6CancelEventHandler
    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        ' The same CancelEventArgs is handed on, so a Validate handler that sets Cancel
        ' affects the focus change.
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself."),
        VB6Annotation(WarningID:=VB6WarningID.Object), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    ReadOnly Property [Object] As Object
        Get
            ' This returns the control itself.
            Return Me
        End Get
    End Property

    <Obsolete("The DataBindings property isn't supported and always returns Nothing."),
        VB6Annotation(WarningID:=VB6WarningID.DataBindings), Browsable(False)>
    Shadows ReadOnly Property DataBindings As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

#End Region

#Region "IVB6ControlHelp members"

    <DefaultValue(0), Localizable(True), Category("Help")>
    Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <Category("Help"), Localizable(True), DefaultValue(0)>
    Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' Base handling runs only when the legacy help lookup reports that it showed nothing,
        ' so a request is never handled twice.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "IVB6ControlOLEDrag members"

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    <Category("Behavior"), Localizable(True), DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Drop is enabled for every OLEDropMode except none.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' Windows Forms supplies no drag data on leave, so an argument with no data, zero
        ' coordinates and all effects is built to feed the leave notification.
        Dim de As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, de, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region

#Region "IVB6ControlDrag members"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception."),
        VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
    Public Property DragIcon As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            ' Clearing the icon with Nothing is accepted, and any image raises.
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."),
        VB6Annotation(WarningID:=VB6WarningID.DragMode)>
    Public Property DragMode As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' Only the manual mode is accepted, and any other mode raises.
            If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception."),
        VB6Annotation(WarningID:=VB6WarningID.Drag)>
    Public Sub Drag(Optional action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Obsolete("DragDrop event isn't supported."),
        VB6Annotation(WarningID:=VB6WarningID.DragDrop), Browsable(False)>
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <Obsolete("DragOver event isn't supported."),
        VB6Annotation(WarningID:=VB6WarningID.DragOver), Browsable(False)>
    Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region


End Class
