Imports System.ComponentModel
Imports System.Reflection

' Scale conversions, containers, parents, tooltips and other helpers the controls share.
Partial Public NotInheritable Class VB6Utils

    ' Window messages a form handles; Mono's WinForms uses the Windows numbers.
    Friend Const WM_ACTIVATE As Integer = &H6
    Friend Const WM_SETREDRAW As Integer = &HB
    Friend Const WM_NCLBUTTONDOWN As Integer = &HA1
    Friend Const WM_SYSCOMMAND As Integer = &H112

    ''' <summary>
    ''' True while a designer hosts the library rather than a running program.
    ''' </summary>
    Public Shared ReadOnly Property IsDesignMode() As Boolean
        Get
            Return LicenseManager.UsageMode = LicenseUsageMode.Designtime
        End Get
    End Property

    ''' <summary>
    ''' The container's scale converter for a control: its parent when that is a VB6 container.
    ''' </summary>
    Private Shared Function GetScaleContainer(ByVal ctrl As Object) As IVB6ControlContainer
        Return TryCast(GetControlContainer(ctrl), IVB6ControlContainer)
    End Function

    ''' <summary>
    ''' Converts a position (or, with isWidth, a width) in the container's scale units to pixels.
    ''' Outside a VB6 container the units are twips.
    ''' </summary>
    Public Shared Function ToPixelX(ByVal ctrl As Object, ByVal value As Single, Optional ByVal isWidth As Boolean = False) As Integer
        Dim container As IVB6ControlContainer = GetScaleContainer(ctrl)
        If container IsNot Nothing Then Return container.ToPixelsX(value, isWidth)
        Return CInt(value / UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True))
    End Function

    Public Shared Function ToPixelY(ByVal ctrl As Object, ByVal value As Single, Optional ByVal isHeight As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer
        Dim container As IVB6ControlContainer = GetScaleContainer(ctrl)
        If container IsNot Nothing Then Return container.ToPixelsY(value, isHeight, ignoreMenu)
        Return CInt(value / UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, False))
    End Function

    Public Shared Function FromPixelX(ByVal ctrl As Object, ByVal value As Integer, Optional ByVal isWidth As Boolean = False) As Single
        Dim container As IVB6ControlContainer = GetScaleContainer(ctrl)
        If container IsNot Nothing Then Return container.FromPixelsX(value, isWidth)
        Return value * UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True)
    End Function

    Public Shared Function FromPixelY(ByVal ctrl As Object, ByVal value As Integer, Optional ByVal isHeight As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single
        Dim container As IVB6ControlContainer = GetScaleContainer(ctrl)
        If container IsNot Nothing Then Return container.FromPixelsY(value, isHeight, ignoreMenu)
        Return value * UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, False)
    End Function

    ''' <summary>
    ''' How many units of a scale mode make one pixel at the screen's DPI: 15 twips at 96 DPI.
    ''' </summary>
    Public Shared Function UnitToPixelRatio(ByVal scaleMode As Integer, ByVal xAxis As Boolean) As Single
        Dim twips As Single = If(xAxis, Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX(), Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelY())
        Select Case CType(scaleMode, VBRUN.ScaleModeConstants)
            Case VBRUN.ScaleModeConstants.vbTwips : Return twips
            Case VBRUN.ScaleModeConstants.vbPoints : Return twips / 20
            Case VBRUN.ScaleModeConstants.vbPixels : Return 1
            Case VBRUN.ScaleModeConstants.vbCharacters : Return twips / If(xAxis, 120, 240)
            Case VBRUN.ScaleModeConstants.vbInches : Return twips / 1440
            Case VBRUN.ScaleModeConstants.vbMillimeters : Return twips * 25.4! / 1440
            Case VBRUN.ScaleModeConstants.vbCentimeters : Return twips * 2.54! / 1440
            Case VBRUN.ScaleModeConstants.vbHimetric : Return twips * 2540 / 1440
            Case Else
                Err.Raise(5)
                Return 1
        End Select
    End Function

    Public Shared Function TwipsToPixelPoint(ByVal x As Single, ByVal y As Single) As Point
        Return New Point(CInt(x / UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True)), CInt(y / UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, False)))
    End Function

    ''' <summary>
    ''' A control array element is named like "Text1_005": the name before the last underscore is
    ''' the array's and the three digits are the index.
    ''' </summary>
    Private Shared Function SplitArrayName(ByVal name As String, ByRef index As Short) As String
        index = -1
        Dim pos As Integer = If(name Is Nothing, -1, name.LastIndexOf("_"c))
        If pos < 0 OrElse name.Length - pos <> 4 OrElse Not Short.TryParse(name.Substring(pos + 1), index) Then
            index = -1
            Return name
        End If
        Return name.Substring(0, pos)
    End Function

    Public Shared Function GetControlIndex(ByVal ctrl As IVB6Component) As Short
        Dim index As Short
        SplitArrayName(ctrl.Name, index)
        Return index
    End Function

    Public Shared Function GetControlName(ByVal ctrl As IVB6Component) As String
        Return SplitArrayName(ctrl.Name, 0)
    End Function

    ''' <summary>
    ''' The control that holds this one: its parent, or a frame, picture box or form. A windowless
    ''' control names its own container.
    ''' </summary>
    Public Shared Function GetControlContainer(ByVal ctrl As Object) As Object
        If TypeOf ctrl Is VB6LightweightControl Then Return CType(ctrl, VB6LightweightControl).Container
        Dim c As Control = TryCast(ctrl, Control)
        Return If(c Is Nothing, Nothing, c.Parent)
    End Function

    Public Shared Sub ChangeContainer(ByVal ctrl As Control, ByVal value As Object)
        ctrl.Parent = CType(value, Control)
    End Sub

    ''' <summary>
    ''' The form that holds a control, or the user control it is part of.
    ''' </summary>
    Public Shared Function GetControlParent(ByVal ctrl As Object) As Object
        Return GetComponentContainer(ctrl)
    End Function

    Public Shared Function GetFormContainer(ByVal ctrl As Control) As VB6Form
        Return TryCast(ctrl.FindForm(), VB6Form)
    End Function

    ''' <summary>
    ''' The form or user control that owns a control or a component.
    ''' </summary>
    Public Shared Function GetComponentContainer(ByVal obj As Object) As IVB6ComponentContainer
        If TypeOf obj Is IVB6HasParentForm Then Return CType(obj, IVB6HasParentForm).ParentForm
        Dim c As Control = TryCast(obj, Control)
        If c IsNot Nothing Then c = c.Parent
        Do While c IsNot Nothing
            If TypeOf c Is IVB6ComponentContainer Then Return CType(c, IVB6ComponentContainer)
            c = c.Parent
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves a component to the Components6 list of its new form and returns that form.
    ''' </summary>
    Public Shared Function SetParentForm(ByVal comp As IVB6HasParentForm, ByVal value As IVB6ComponentContainer) As Object
        Dim old As IVB6ComponentContainer = comp.ParentForm
        If old IsNot Nothing Then old.Components6.Remove(CType(comp, Component))
        If value IsNot Nothing AndAlso Not value.Components6.Contains(CType(comp, Component)) Then value.Components6.Add(CType(comp, Component))
        Return value
    End Function

    Public Shared Sub SetTooltip(ByVal ctrl As Control, ByVal value As String)
        Dim container As IVB6ComponentContainer = GetComponentContainer(ctrl)
        If container IsNot Nothing Then container.TooltipControl.SetToolTip(ctrl, value)
    End Sub

    Public Shared Function GetTooltip(ByVal ctrl As Control) As String
        Dim container As IVB6ComponentContainer = GetComponentContainer(ctrl)
        If container Is Nothing Then Return ""
        Return container.TooltipControl.GetToolTip(ctrl)
    End Function

    ''' <summary>
    ''' Opens the help file at the control's topic; False when there is no file or topic, so the
    ''' caller falls back to the default help.
    ''' </summary>
    Public Shared Function ShowHelp(ByVal ctrl As Control, ByVal helpFile As String, ByVal hWnd As IntPtr, ByVal helpContextID As Integer, ByVal whatsThisHelpID As Integer) As Boolean
        If String.IsNullOrEmpty(helpFile) OrElse helpContextID = 0 Then Return False
        Help.ShowHelp(ctrl, helpFile, HelpNavigator.TopicId, helpContextID.ToString())
        Return True
    End Function

    Public Shared Sub ShowWhatsThisHelp(ByVal ctrl As Control, ByVal helpFile As String, ByVal hWnd As IntPtr, ByVal helpContextID As Integer, ByVal whatsThisHelpID As Integer)
        If String.IsNullOrEmpty(helpFile) OrElse whatsThisHelpID = 0 Then Return
        Help.ShowHelp(ctrl, helpFile, HelpNavigator.TopicId, whatsThisHelpID.ToString())
    End Sub

    ''' <summary>
    ''' Shows a menu's items as a context menu at a point of the form; boldCommand names the item
    ''' shown in bold.
    ''' </summary>
    Public Shared Sub ShowPopupMenu(ByVal form As Control, ByVal menu As VB6Menu, ByVal flags As Integer, ByVal pt As Point, ByVal boldCommand As Object)
        Dim popup As New ContextMenuStrip()
        Dim items As New List(Of ToolStripItem)
        For Each item As ToolStripItem In menu.DropDownItems
            items.Add(item)
        Next
        ' Mono's Add leaves an item in its former collection too, whose layout would take it back.
        menu.DropDownItems.Clear()
        Dim bold As ToolStripItem = TryCast(boldCommand, ToolStripItem)
        If bold IsNot Nothing Then bold.Font = New Font(bold.Font, FontStyle.Bold)
        popup.Items.AddRange(items.ToArray())
        ' The items go back to their menu when the popup closes.
        AddHandler popup.Closed, Sub()
                                     popup.Items.Clear()
                                     menu.DropDownItems.AddRange(items.ToArray())
                                 End Sub
        Dim align As ToolStripDropDownDirection = ToolStripDropDownDirection.BelowRight
        If (flags And VBRUN.MenuControlConstants.vbPopupMenuRightAlign) <> 0 Then align = ToolStripDropDownDirection.BelowLeft
        popup.Show(form, pt, align)
        ' As in VB6, PopupMenu returns once the user has chosen, or closed the menu.
        Do While popup.Visible
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Copies the browsable read-write properties that both objects have, or only the named ones.
    ''' "*nonbrowsable*" among the names also lets properties hidden from the designer through.
    ''' Name, Index, Parent, Container and Visible stay as they are.
    ''' </summary>
    Public Shared Sub CopyProperties(ByVal source As Object, ByVal dest As Object, ByVal ParamArray names() As String)
        Dim nonBrowsable As Boolean = Array.IndexOf(names, "*nonbrowsable*") >= 0
        Dim onlyNames As List(Of String) = names.Where(Function(n) n <> "*nonbrowsable*").ToList()
        Dim skip() As String = {"Name", "Index", "Parent", "Container", "Visible", "Site", "WindowTarget", "ParentForm"}
        For Each srcProp As PropertyDescriptor In TypeDescriptor.GetProperties(source)
            If onlyNames.Count > 0 AndAlso Not onlyNames.Contains(srcProp.Name) Then Continue For
            If onlyNames.Count = 0 AndAlso (skip.Contains(srcProp.Name) OrElse Not (srcProp.IsBrowsable OrElse nonBrowsable)) Then Continue For
            Dim destProp As PropertyDescriptor = TypeDescriptor.GetProperties(dest)(srcProp.Name)
            If destProp Is Nothing OrElse destProp.IsReadOnly OrElse srcProp.IsReadOnly Then Continue For
            Try
                destProp.SetValue(dest, srcProp.GetValue(source))
            Catch ex As Exception
                ' A property the destination refuses keeps its value.
            End Try
        Next
    End Sub

    Public Shared Sub SetVB6FontStyle(ByVal ctrl As Control, ByVal style As FontStyle, ByVal value As Boolean)
        ctrl.Font = New Font(ctrl.Font, If(value, ctrl.Font.Style Or style, ctrl.Font.Style And Not style))
    End Sub

    ''' <summary>
    ''' Sets a control's cursor from a VB6 MousePointer value; vbCustom (99) uses the MouseIcon.
    ''' </summary>
    Public Shared Sub SetMouseCursor(ByVal mousePointer As Integer, ByVal mouseIcon As Image, ByRef cursor As Cursor)
        Select Case mousePointer
            Case 0 : cursor = Cursors.Default
            Case 1 : cursor = Cursors.Arrow
            Case 2 : cursor = Cursors.Cross
            Case 3 : cursor = Cursors.IBeam
            Case 4, 15 : cursor = Cursors.SizeAll
            Case 5 : cursor = Cursors.SizeAll
            Case 6 : cursor = Cursors.SizeNESW
            Case 7 : cursor = Cursors.SizeNS
            Case 8 : cursor = Cursors.SizeNWSE
            Case 9 : cursor = Cursors.SizeWE
            Case 10 : cursor = Cursors.UpArrow
            Case 11 : cursor = Cursors.WaitCursor
            Case 12 : cursor = Cursors.No
            Case 13 : cursor = Cursors.AppStarting
            Case 14 : cursor = Cursors.Help
            Case 99
                Dim bmp As Bitmap = TryCast(mouseIcon, Bitmap)
                cursor = If(bmp Is Nothing, Cursors.Default, New Cursor(bmp.GetHicon()))
        End Select
    End Sub

    ''' <summary>
    ''' The border width and height around a control's client area, each side.
    ''' </summary>
    Public Shared Function GetBorderSize(ByVal ctrl As Control) As Size
        Return New Size((ctrl.Width - ctrl.ClientSize.Width) \ 2, (ctrl.Height - ctrl.ClientSize.Height) \ 2)
    End Function

    ''' <summary>
    ''' The height of a form's visible main menu, which client coordinates include; 0 elsewhere.
    ''' </summary>
    Public Shared Function GetMainMenuHeight(ByVal ctrl As Control) As Integer
        Dim frm As Form = TryCast(ctrl, Form)
        If frm Is Nothing OrElse frm.MainMenuStrip Is Nothing Then Return 0
        ' A VB6 menu bar keeps its own Visible flag: the base Visible reads False while the form is
        ' hidden, as it is in its constructor.
        Dim vb6Menu As VB6MainMenu = TryCast(frm.MainMenuStrip, VB6MainMenu)
        If Not If(vb6Menu IsNot Nothing, vb6Menu.Visible, frm.MainMenuStrip.Visible) Then Return 0
        Return frm.MainMenuStrip.Height
    End Function

    Public Shared Function HasFocusableChildControls(ByVal ctrl As Control) As Boolean
        For Each child As Control In ctrl.Controls
            If child.CanSelect AndAlso child.TabStop Then Return True
            If HasFocusableChildControls(child) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The transparent controls among a container's children, gathered once into cache.
    ''' </summary>
    Public Shared Function GetTransparentControls(ByRef cache As List(Of Control), ByVal controls As Control.ControlCollection) As List(Of Control)
        If cache Is Nothing Then
            cache = New List(Of Control)
            For Each ctrl As Control In controls
                Dim tc As IVB6TransparentControl = TryCast(ctrl, IVB6TransparentControl)
                If tc IsNot Nothing AndAlso tc.IsTransparent() Then cache.Add(ctrl)
            Next
        End If
        Return cache
    End Function

    ''' <summary>
    ''' The windowless controls of a form or user control, in the order they are painted.
    ''' </summary>
    Public Shared Function GetLightweightControls(ByVal container As IVB6ComponentContainer) As List(Of VB6LightweightControl)
        Return container.Components6.OfType(Of VB6LightweightControl)().ToList()
    End Function

    ''' <summary>
    ''' Paints the windowless controls that a container holds.
    ''' </summary>
    Public Shared Sub RefreshLightweightControls(ByVal container As Control, ByVal gr As Graphics)
        Dim owner As IVB6ComponentContainer = If(TryCast(container, IVB6ComponentContainer), GetComponentContainer(container))
        If owner Is Nothing OrElse owner.LightweightControls Is Nothing Then Return
        For Each lw As VB6LightweightControl In owner.LightweightControls
            If lw.Visible AndAlso lw.Container Is container Then lw.Refresh(gr)
        Next
    End Sub

    ''' <summary>
    ''' An image given by position or key: 0, Missing, Empty and "" give Nothing (no image) when
    ''' zeroIsNone is True; any other value stays as it is.
    ''' </summary>
    Public Shared Function ConvertImageListIndex(ByVal image As Object, ByVal zeroIsNone As Boolean) As Object
        If image Is Nothing OrElse TypeOf image Is System.Reflection.Missing OrElse TypeOf image Is DBNull Then Return Nothing
        If TypeOf image Is String Then Return If(CStr(image) = "", Nothing, image)
        If zeroIsNone AndAlso CInt(image) = 0 Then Return Nothing
        Return image
    End Function

    ''' <summary>
    ''' A caption as a WinForms control shows it; Nothing becomes "".
    ''' </summary>
    Public Shared Function SetCaption(ByVal value As String) As String
        Return If(value, "")
    End Function

    ''' <summary>
    ''' A designer packs an item's VB6 properties into its Tag as "Name=Value" entries joined by
    ''' "|", such as "Key=first|Tag=abc". A Tag with no "=" is a plain Tag.
    ''' </summary>
    Public Shared Function SplitTagProperty(ByVal tag As Object) As Dictionary(Of String, String)
        Dim props As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim text As String = TryCast(tag, String)
        If String.IsNullOrEmpty(text) Then Return props
        If Not text.Contains("=") Then
            props("Tag") = text
            Return props
        End If
        For Each entry As String In text.Split("|"c)
            Dim pos As Integer = entry.IndexOf("="c)
            If pos > 0 Then props(entry.Substring(0, pos)) = entry.Substring(pos + 1)
        Next
        Return props
    End Function

    ''' <summary>
    ''' Assigns the properties packed in a Tag to the object, and returns the Tag that remains.
    ''' </summary>
    Public Shared Function SplitAssignTagProperty(ByVal obj As Object, ByVal tag As Object) As Object
        If Not TypeOf tag Is String Then Return tag
        Dim props As Dictionary(Of String, String) = SplitTagProperty(tag)
        Dim result As String = Nothing
        For Each kv As KeyValuePair(Of String, String) In props
            If String.Equals(kv.Key, "Tag", StringComparison.OrdinalIgnoreCase) Then
                result = kv.Value
            Else
                CallByName(obj, kv.Key, CallType.Let, kv.Value)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' The property a control's value lives in: the VB6Object attribute's DefaultMember, else the
    ''' DefaultProperty attribute, else Text.
    ''' </summary>
    Public Shared Function GetDefaultPropertyInfo(ByVal ctrl As Object) As PropertyInfo
        Dim t As Type = ctrl.GetType()
        Dim name As String = Nothing
        Dim vb6Attr As VB6ObjectAttribute = CType(Attribute.GetCustomAttribute(t, GetType(VB6ObjectAttribute)), VB6ObjectAttribute)
        If vb6Attr IsNot Nothing Then name = vb6Attr.DefaultMember
        If String.IsNullOrEmpty(name) Then
            Dim defAttr As DefaultPropertyAttribute = CType(Attribute.GetCustomAttribute(t, GetType(DefaultPropertyAttribute)), DefaultPropertyAttribute)
            If defAttr IsNot Nothing Then name = defAttr.Name
        End If
        If String.IsNullOrEmpty(name) Then name = "Text"
        Return t.GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
    End Function

    Private Shared m_TypesWithProgID As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' The program's classes by ProgID, filled by ParseClientAssembly.
    ''' </summary>
    Friend Shared ReadOnly Property TypesWithProgID() As Dictionary(Of String, Type)
        Get
            Return m_TypesWithProgID
        End Get
    End Property

    ''' <summary>
    ''' Reads the program's classes, each under its ProgId attribute and its full name, and the
    ''' VB6 names (VB6Object attributes) of the library's and the program's classes.
    ''' </summary>
    Friend Shared Sub ParseClientAssembly()
        Dim asm As Assembly = If(VB6SpecialMethods.ClientAssembly, Assembly.GetEntryAssembly())
        For Each t As Type In GetLoadableTypes(GetType(VB6Utils).Assembly).Concat(GetLoadableTypes(asm))
            Dim vb6Attr As VB6ObjectAttribute = CType(Attribute.GetCustomAttribute(t, GetType(VB6ObjectAttribute), False), VB6ObjectAttribute)
            If vb6Attr IsNot Nothing Then Functions.VB6ObjectAttributes(t) = vb6Attr
        Next
        For Each t As Type In GetLoadableTypes(asm)
            Dim progId As System.Runtime.InteropServices.ProgIdAttribute = CType(Attribute.GetCustomAttribute(t, GetType(System.Runtime.InteropServices.ProgIdAttribute)), System.Runtime.InteropServices.ProgIdAttribute)
            If progId IsNot Nothing Then m_TypesWithProgID(progId.Value) = t
            If t.FullName IsNot Nothing AndAlso Not m_TypesWithProgID.ContainsKey(t.FullName) Then m_TypesWithProgID(t.FullName) = t
        Next
    End Sub

    Private Shared Function GetLoadableTypes(ByVal asm As Assembly) As Type()
        If asm Is Nothing Then Return New Type() {}
        Try
            Return asm.GetTypes()
        Catch ex As ReflectionTypeLoadException
            Return ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
    End Function

End Class
