' Makes the Windows Forms TreeView behave like the VB6 MSComctlLib TreeView, keeping VB6 property,
' method and event names over the .NET control. VB6 enum properties such as LabelEdit, LineStyle
' and Style are stored only as the base control's Boolean flags and are worked back out of those
' flags when read. Positions, sizes, indentation and hit-test points are converted between VB6
' units and pixels through VB6Utils. Nodes are reached through one VB6Nodes wrapper, and every
' node event maps the base TreeNode back to its VB6Node with FindVB6Item before raising the VB6
' event. Selection also drives the node image refresh and the SingleSel expand and collapse logic,
' and the OLEDragMode and OLEDropMode settings pick between automatic drag handling and VB6 OLE
' events.
Option Strict Off
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events
Imports DorteTia.VB6Library.MSComctlLib
Imports VBRUN

''' <include file="DocImg.xml" path="Doc/TreeView/TV_TreeView/*"/>
<DefaultEvent("BeforeLabelEdit")>
<VB6Object("MSComctlLib.TreeView", AlternateName:="MSComctlLib.TreeCtrl.2", IgnoreMembers:="Negotiate")>
Public Class VB6TreeView
	Inherits TreeView
	Implements IVB6Control, IVB6CopyProperties

	'unsupported:

	'Appearance
	'BorderStyle
	'HotTracking
	'Negotiate/Nodes.Negotiate
	'PathSeparator/Nodes.PathSeparator

#Region "Constructor"
	Public Sub New()
		MyBase.New()

		' This goes through the shadowed LabelEdit property, so tvwAutomatic ends up as base
		' LabelEdit = True.
		LabelEdit = LabelEditConstants.tvwAutomatic 'automatic by default
		'The DataType Property determines whether the Key property is
		  'a String (text values) or a long (numeric values). Default: 0
		'We do not support this property. We always use strings.
		ShowRootLines = False
		' Indent is in pixels; the Indentation property exposes the same value in VB6 units.
		' Because ShowRootLines was just set to False, LineStyle reads back as tvwTreeLines until
		' it is changed.
		Indent = 37 'default=37
	End Sub
#End Region

	''' <summary>
	''' Copies the simple properties, then rebuilds the node tree from the source control. A source
	''' that is not a VB6TreeView is ignored without error.
	''' </summary>
	Public Sub CopyFrom(control As Object) Implements IVB6CopyProperties.CopyFrom
		Dim tv = TryCast(control, VB6TreeView)
		If tv Is Nothing Then Return

		VB6Utils.CopyProperties(tv, Me)

		ImageList = tv.ImageList
		' Maps each source node to its new copy so that a child can be attached under the copy of
		' its parent.
		Dim dic As New Generic.Dictionary(Of VB6Node, VB6Node)
		For Each src As VB6Node In tv.Nodes
			Dim node As VB6Node = Nothing
			If src.Parent Is Nothing Then
				node = Me.Nodes.Add(Nothing, 2, src.Key, src.Text, src.Image, src.SelectedImage)
			Else
				' The loop needs each parent to be visited before its children; a child met first
				' would make dic(src.Parent) throw KeyNotFoundException.
				node = Me.Nodes.Add(dic(src.Parent), 4, src.Key, src.Text, src.Image, src.SelectedImage)
			End If
			node.ExpandedImage = src.ExpandedImage
			node.BackColor = src.BackColor
			node.ForeColor = src.ForeColor
			node.Bold = src.Bold
			node.Checked = src.Checked
			' As a result, every copied node is expanded whatever its state in the source control.
			node.Expanded = True 'HACK: temp hack to work around a .NET bug which doesn't restore the state of ImageIndex/ImageKey when the node is created as invisible.
			node.Tag = src.Tag
			' The mapping is added only after the copy exists. A source node met twice would make
			' Add throw ArgumentException.
			dic.Add(src, node)
		Next
	End Sub



#Region "New VB6 Members"

	''' <summary>
	''' This only passes through to the base Name, so the member can satisfy the VB6 component
	''' interface.
	''' </summary>
	Public Shadows Property Name As String Implements IVB6Component.Name
		Get
			Return MyBase.Name
		End Get
		Set(value As String)
			MyBase.Name = value
		End Set
	End Property

	''' <include file="DocImg.xml" path="Doc/VB6/Index/*"/>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public ReadOnly Property Index As Short Implements IVB6Component.Index
		Get
			' The index is worked out by VB6Utils on every read; it is not stored on the control.
			Return VB6Utils.GetControlIndex(Me)
		End Get
	End Property
	''' <include file="DocImg.xml" path="Doc/VB6/Container/*"/>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Property Container As Object Implements IVB6Control.Container
		Get
			Return VB6Utils.GetControlContainer(Me)
		End Get
		Set(value As Object)
			' Assigning a container hands the reparenting to VB6Utils instead of setting the .NET
			' Parent directly.
			VB6Utils.ChangeContainer(Me, value)
		End Set
	End Property
	''' <include file="DocImg.xml" path="Doc/VB6/Parent/*"/>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
		Get
			Return VB6Utils.GetControlParent(Me)
		End Get
	End Property

	''' <summary>
	''' Holds the VB6 wrapper. The base control is given the wrapper's inner ImageList, so the
	''' getter returns the wrapper, not the base list.
	''' </summary>
	Private m_ImageList As VB6ImageList
	''' <include file="DocImg.xml" path="Doc/VB6/Imagelist/*"/>
	<DefaultValue(GetType(VB6ImageList), Nothing)>
	<Localizable(True)>
	<Category("Behavior")>
	Public Shadows Property ImageList As VB6ImageList
		Get
			Return m_ImageList
		End Get
		Set(value As VB6ImageList)
			m_ImageList = value
			If value IsNot Nothing Then
				MyBase.ImageList = value.ImageList
			Else
				' Assigning Nothing also clears the base list, so no stale images stay attached.
				MyBase.ImageList = Nothing
			End If
		End Set
	End Property

	''' <include file="DocImg.xml" path="Doc/VB6/Indentation/*"/>
	<DefaultValue(566.9291)>
	<Category("Appearance")>
	<Localizable(True)>
	Public Property Indentation As Single
		Get
			' Converts pixels to VB6 units. With a ratio of 15 units per pixel, the default 37
			' pixels reads as 555. Setting 560 gives CInt(37.33) = 37 pixels, so values between
			' pixels are rounded and do not read back exactly.
			Return Indent * VB6Utils.UnitToPixelRatio(1, True)
		End Get
		Set(value As Single)
			Indent = CInt(value / VB6Utils.UnitToPixelRatio(1, True))
		End Set
	End Property

	''' <include file="DocImg.xml" path="Doc/VB6/LabelEdit/*"/>
	<Category("Behavior")>
	<DefaultValue(GetType(LabelEditConstants), "0")>
	Public Shadows Property LabelEdit As LabelEditConstants
		Get
			' The base control holds only a Boolean, so the getter can only return these two
			' constants.
			If Not MyBase.LabelEdit Then Return LabelEditConstants.tvwManual
			Return LabelEditConstants.tvwAutomatic
		End Get
		Set(value As LabelEditConstants)
			Select Case value
				Case LabelEditConstants.tvwManual
					MyBase.LabelEdit = False
				Case LabelEditConstants.tvwAutomatic
					MyBase.LabelEdit = True
				Case Else
					' Any other constant goes to VB6Errors.InvalidPropertyValue, and the base
					' LabelEdit flag is left as it was.
					VB6Errors.InvalidPropertyValue(Nothing)
			End Select
		End Set
	End Property

	''' <include file="DocImg.xml" path="Doc/VB6/Scroll/*"/>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property Scroll As Boolean
		Get
			' Scroll is another name for the base Scrollable flag; both accessors touch the same
			' value.
			Return MyBase.Scrollable
		End Get
		Set(value As Boolean)
			Scrollable = value
		End Set
	End Property

	''' <include file="DocImg.xml" path="Doc/TreeView/TV_LineStyle/*"/>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Property LineStyle As TreeLineStyleConstants
		Get
			' Only ShowRootLines is consulted, so ShowLines set by Style has no effect on what
			' LineStyle reports.
			If Not ShowRootLines Then Return TreeLineStyleConstants.tvwTreeLines
			Return TreeLineStyleConstants.tvwRootLines
		End Get
		Set(value As TreeLineStyleConstants)
			Select Case value
				Case TreeLineStyleConstants.tvwTreeLines
					ShowRootLines = False
				Case TreeLineStyleConstants.tvwRootLines
					ShowRootLines = True
				Case Else
					VB6Errors.InvalidPropertyValue(Nothing)
			End Select
		End Set
	End Property

	''' <summary>
	''' Created when the field is initialized, before the constructor body runs. One wrapper lives
	''' for the whole life of the control and shadows the base Nodes collection.
	''' </summary>
	Private m_Nodes As New VB6Nodes(Me)
	''' <include file="DocImg.xml" path="Doc/TreeView/TV_Nodes/*"/>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Shadows ReadOnly Property Nodes() As VB6Nodes
		Get
			Return m_Nodes
		End Get
	End Property
	''' <summary>
	''' Gives access to the raw Windows Forms node collection that the VB6Nodes wrapper sits over.
	''' </summary>
	Public ReadOnly Property Nodes_() As TreeNodeCollection
		Get
			Return MyBase.Nodes
		End Get
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Shadows Property SelectedItem() As VB6Node
		Get
			' Maps the base SelectedNode to its wrapper. The setter selects the wrapped TreeNode
			' held in VB6Node.Object, and Nothing clears the selection.
			If SelectedNode Is Nothing Then Return Nothing
			Return Me.Nodes.FindVB6Item(SelectedNode)
		End Get
		Set(value As VB6Node)
			If value Is Nothing Then
				SelectedNode = Nothing
			Else
				SelectedNode = value.Object
			End If
		End Set
	End Property

	Private m_DropHighlight As VB6Node
	''' <include file="DocImg.xml" path="Doc/VB6/DropHighlight/*"/>
	<VB6Annotation(WarningID:=VB6WarningID.TreeView_DropHighlight)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Property DropHighlight() As VB6Node
		Get
			Return m_DropHighlight
		End Get
		Set(value As VB6Node)
			' Setting this only stores the node reference.
			m_DropHighlight = value
		End Set
	End Property

	Private m_SingleSel As Boolean
	''' <include file="DocImg.xml" path="Doc/TreeView/TV_SingleSel/*"/>
	<Localizable(True)>
	<Category("Behavior")>
	<DefaultValue(False)>
	Public Property SingleSel() As Boolean
		Get
			Return m_SingleSel
		End Get
		Set(value As Boolean)
			' Read by ProcessSingleSel each time a selection completes.
			m_SingleSel = value
		End Set
	End Property

	'implements SingleSel
	Dim previouslySelectedNode As TreeNode = Nothing
	''' <summary>
	''' When SingleSel is on, it collapses the previously selected node unless that node is an
	''' ancestor of the new one, then expands the new node and remembers it. Selecting A and then
	''' its child A1 leaves A open. Selecting B after that collapses A1 but not A. While SingleSel
	''' is off, the remembered node is not updated.
	''' </summary>
	Private Sub ProcessSingleSel(node As TreeNode)
		If (SingleSel) Then
			If (node IsNot Nothing AndAlso previouslySelectedNode IsNot Nothing AndAlso Not (IsAncestor(node, previouslySelectedNode))) Then
				previouslySelectedNode.Collapse()
			End If
			If (node IsNot Nothing) Then
				node.Expand()
			End If
			previouslySelectedNode = node
		End If
	End Sub
	''' <summary>
	''' Walks up the Parent chain and returns False for a root node. A node is never its own
	''' ancestor, so reselecting the same node collapses it and then expands it again.
	''' </summary>
	Private Function IsAncestor(currentNode As TreeNode, ancestorNode As TreeNode) As Boolean
		While (currentNode.Parent IsNot Nothing)
			If (currentNode.Parent Is ancestorNode) Then
				Return True
			End If
			currentNode = currentNode.Parent
		End While
		Return False
	End Function

	''' <include file="DocImg.xml" path="Doc/TreeView/TV_Style/*"/>
	<DefaultValue(GetType(TreeStyleConstants), "7")>
	<RefreshProperties(RefreshProperties.All)>
	<Localizable(True)>
	<Category("Appearance")>
	Public Shadows Property [Style]() As TreeStyleConstants
		Get
			' Only the four picture variants can be returned, because text-only and picture styles
			' set the same flags. For example, setting tvwTextOnly reads back as tvwPictureText.
			If ShowPlusMinus = False AndAlso ShowLines = False Then Return TreeStyleConstants.tvwPictureText
			If ShowPlusMinus = False AndAlso ShowLines = True Then Return TreeStyleConstants.tvwTreelinesPictureText
			If ShowPlusMinus = True AndAlso ShowLines = False Then Return TreeStyleConstants.tvwPlusPictureText
			Return TreeStyleConstants.tvwTreelinesPlusMinusPictureText
		End Get
		Set(value As TreeStyleConstants)
			Dim oldShowRootLines = ShowRootLines 'save because we set ShowRootLines in .NET, but don't have a related ShowLines in VB6 property
			Select Case value
				Case TreeStyleConstants.tvwTextOnly, TreeStyleConstants.tvwPictureText
					ShowPlusMinus = False
					ShowLines = False
				Case TreeStyleConstants.tvwPlusMinusText, TreeStyleConstants.tvwPlusPictureText
					ShowPlusMinus = True
					ShowLines = False
				Case TreeStyleConstants.tvwTreelinesText, TreeStyleConstants.tvwTreelinesPictureText
					ShowPlusMinus = False
					ShowLines = True
				Case TreeStyleConstants.tvwTreelinesPlusMinusText, TreeStyleConstants.tvwTreelinesPlusMinusPictureText
					ShowPlusMinus = True
					ShowLines = True
				Case Else
					VB6Errors.InvalidPropertyValue(Nothing)
			End Select
			' Restoring the saved value means a Style change never alters what LineStyle reports.
			ShowRootLines = oldShowRootLines
		End Set
	End Property
	Public Function GetVisibleCount() As Integer
		' Returns the base VisibleCount, the number of items that fit fully in the client area.
		Return VisibleCount
	End Function
	''' <include file="DocImg.xml" path="Doc/VB6/HitTest/*"/>
	Public Function HitTest(x As Single, y As Single) As VB6Node
		' VB6 passes coordinates in twips, while GetNodeAt expects client pixels.
		Dim pt = VB6Utils.TwipsToPixelPoint(x, y) 'convert from twips to pixel
		Dim node As TreeNode = GetNodeAt(pt.X, pt.Y)
		Return Me.Nodes.FindVB6Item(node)
	End Function

	''' <include file="DocImg.xml" path="Doc/TreeView/TV_StartLabelEdit/*"/>
	Public Sub StartLabelEdit()
		' Does nothing when no node is selected.
		Dim node As TreeNode = SelectedNode
		If node IsNot Nothing Then
			node.BeginEdit()
		End If
	End Sub
#End Region

#Region "Redefined events"

	''' <inheritdoc cref="VB6AfterLabelEditEventHandler"/>
	Public Shadows Event AfterLabelEdit As VB6AfterLabelEditEventHandler
	''' <inheritdoc cref="VB6AfterLabelEditEventDispatcher.Raise"/>
	Protected Overrides Sub OnAfterLabelEdit(e As NodeLabelEditEventArgs)
		' The base .NET event runs first, then the VB6 event gets the cancel flag as a Short.
		' CShort(True) is -1 and False is 0. e.Label is passed on as it is and may be Nothing.
		MyBase.OnAfterLabelEdit(e)
		Dim cancel As Short = CShort(e.CancelEdit)
		Dim newString As String = e.Label
		VB6AfterLabelEditEventDispatcher.Raise(Me, NameOf(AfterLabelEdit), cancel, newString)
		' Any nonzero value a handler leaves in cancel, such as 1 or -1, cancels the edit.
		e.CancelEdit = cancel <> 0
	End Sub
	''' <inheritdoc cref="VB6ByrefShortEventHandler"/>
	Public Shadows Event BeforeLabelEdit As VB6ByrefShortEventHandler
	Protected Overrides Sub OnBeforeLabelEdit(e As NodeLabelEditEventArgs)
		' The same cancel round trip as AfterLabelEdit: the Short is read back after the VB6
		' handlers run.
		MyBase.OnBeforeLabelEdit(e)
		Dim cancel As Short = CShort(e.CancelEdit)
		VB6ByrefShortEventDispatcher.Raise(Me, NameOf(BeforeLabelEdit), cancel)
		e.CancelEdit = cancel <> 0
	End Sub

	''' <include file="DocImg.xml" path="Doc/TreeView/TV_Collapse/*"/>
	Public Event Collapse As VB6TreeNodeEventHandler
	''' <summary>
	''' The VB6 Collapse event is raised from BeforeCollapse, so handlers run while the node is
	''' still expanded. Expand, by contrast, is raised after expanding.
	''' </summary>
	Protected Overrides Sub OnBeforeCollapse(e As TreeViewCancelEventArgs)
		MyBase.OnBeforeCollapse(e)
		Dim node = Nodes.FindVB6Item(e.Node)
		VB6TreeNodeEventDispatcher.Raise(Me, NameOf(Collapse), node)
	End Sub
	Protected Overrides Sub OnAfterCollapse(e As TreeViewEventArgs)
		MyBase.OnAfterCollapse(e)
		' Once the node has collapsed, IsExpanded is False, so SetNodeImage switches back from
		' ExpandedImage to Image.
		SetNodeImage(Nodes.FindVB6Item(e.Node))
	End Sub

	''' <include file="DocImg.xml" path="Doc/TreeView/TV_Expand/*"/>
	Public Event Expand As VB6TreeNodeEventHandler
	Protected Overrides Sub OnAfterExpand(e As TreeViewEventArgs)
		MyBase.OnAfterExpand(e)
		Dim node = Nodes.FindVB6Item(e.Node)
		' Raised after the base expand completes, so handlers see the node already open; the image
		' is then switched to ExpandedImage if one is set.
		VB6TreeNodeEventDispatcher.Raise(Me, NameOf(Expand), node)
		SetNodeImage(node)
	End Sub
	''' <summary>
	''' Uses ExpandedImage only while the node is expanded and an ExpandedImage is set, otherwise
	''' Image. A String becomes ImageKey; anything else is treated as a one-based VB6 index, so
	''' Image = 3 gives ImageIndex 2. Under Option Strict Off an Image of Nothing becomes
	''' CInt(Nothing) = 0, giving ImageIndex -1.
	''' </summary>
	Private Sub SetNodeImage(vb6node As VB6Node)
		Dim node As System.Windows.Forms.TreeNode = vb6node.Object
		Dim image As Object = vb6node.Image
		If node.IsExpanded AndAlso vb6node.ExpandedImage IsNot Nothing Then image = vb6node.ExpandedImage
		If TypeOf image Is String Then
			node.ImageKey = CStr(image)
		Else
			node.ImageIndex = CInt(image) - 1
		End If
		' Repaints the whole control so the changed image shows at once.
		node.TreeView.Refresh()
	End Sub

	Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
		MyBase.OnAfterSelect(e)
		Dim node = Nodes.FindVB6Item(e.Node)
		SetNodeImage(node) 'needed to raise image during drawing when the node is selected
		' SingleSel is handled after the image update, so expanding the newly selected node also
		' goes through OnAfterExpand and raises Expand.
		ProcessSingleSel(e.Node)
	End Sub

	''' <include file="DocImg.xml" path="Doc/TreeView/TV_NodeCheck/*"/>
	Public Event NodeCheck As VB6TreeNodeEventHandler
	Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
		MyBase.OnAfterCheck(e)
		' Raised after the base check state has changed, so handlers read the new Checked value.
		VB6TreeNodeEventDispatcher.Raise(Me, NameOf(NodeCheck), Nodes.FindVB6Item(e.Node))
	End Sub

	''' <include file="DocImg.xml" path="Doc/VB6/NodeClick/*"/>
	Public Event NodeClick As VB6TreeNodeEventHandler
	Protected Overrides Sub OnNodeMouseClick(e As TreeNodeMouseClickEventArgs)
		MyBase.OnNodeMouseClick(e)
		' Selects the clicked node before NodeClick is raised, including on right clicks.
		' Assigning SelectedNode runs OnAfterSelect, so the image and SingleSel updates happen
		' before NodeClick handlers see SelectedItem.
		If Not SelectedNode Is e.Node Then
			SelectedNode = e.Node
		End If
		VB6TreeNodeEventDispatcher.Raise(Me, NameOf(NodeClick), Nodes.FindVB6Item(e.Node))
	End Sub
#End Region

#Region "Mirrored VB6 members"
	''' <include file="DocImg.xml" path="Doc/VB6/BorderStyle/*"/>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	<VB6Annotation(WarningID:=VB6WarningID.ProgressBar_BorderStyle)>
	<Obsolete("The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")>
	Public Shadows Property BorderStyle As Integer
		Get
			' The getter is fixed at 1. Only assigning a different value reaches
			' VB6Errors.UnsupportedMember.
			Return 1
		End Get
		Set(value As Integer)
			If value <> 1 Then VB6Errors.UnsupportedMember(Me, "The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")
		End Set
	End Property

	''' <include file="DocImg.xml" path="Doc/VB6/Appearance/*"/>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	<VB6Annotation(WarningID:=VB6WarningID.Appearance)>
	<Obsolete("The Appearance property isn't supported. Assignigning a zero value throws an exception.")>
	Public Shadows Property Appearance As MSComctlLib.AppearanceConstants
		Get
			' The getter always reports cc3D, and the setter does nothing with the value it
			' receives.
			Return MSComctlLib.AppearanceConstants.cc3D
		End Get
		Set(value As MSComctlLib.AppearanceConstants)
		End Set
	End Property

	' Part of the VB6 shape
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Shadows Property Left As Single
		Get
			' Position and size are converted between VB6 units and pixels by VB6Utils; the
			' Boolean arguments are passed on as given.
			Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
		End Get
		Set(value As Single)
			MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
		End Set
	End Property
	' Part of the VB6 shape
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Shadows Property Top As Single
		Get
			Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
		End Get
		Set(value As Single)
			MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
		End Set
	End Property
	' Part of the VB6 Shape
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Shadows Property Width As Single
		Get
			Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
		End Get
		Set(value As Single)
			MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
		End Set
	End Property
	' Part of the VB6 Shape
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Shadows Property Height As Single
		Get
			Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
		End Get
		Set(value As Single)
			MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
		End Set
	End Property

	''' <include file="DocImg.xml" path="Doc/VB6/Move/*"/>
	Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
		' Single.MinValue marks an omitted argument, so passing it explicitly also keeps the
		' current value. Current values are read in VB6 units and converted back, and all four
		' bounds are applied in one SetBounds call.
		If top = Single.MinValue Then top = Me.Top
		If width = Single.MinValue Then width = Me.Width
		If height = Single.MinValue Then height = Me.Height
		SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
	End Sub
	''' <include file="DocImg.xml" path="Doc/VB6/ZOrder/*"/>
	Public Shadows Sub ZOrder(Optional position As Integer = 0) 'do NOT change this from an integer to something else (partial doc comment!)
		' Zero brings the control to the front; any other value sends it to the back.
		If position = 0 Then BringToFront() Else SendToBack()
	End Sub

	Dim m_MousePointer As MSComctlLib.MousePointerConstants = MSComctlLib.MousePointerConstants.ccDefault
	''' <include file="DocImg.xml" path="Doc/VB6/MousePointer/*"/>
	<DefaultValue(GetType(MSComctlLib.MousePointerConstants), "0")>
	<Browsable(False)>
	Public Shadows Property MousePointer() As MSComctlLib.MousePointerConstants
		Get
			Return m_MousePointer
		End Get
		Set(value As MSComctlLib.MousePointerConstants)
			' The pointer is applied together with the current MouseIcon, because a custom pointer
			' needs both. The MouseIcon setter likewise pairs the new icon with the stored
			' pointer.
			VB6Utils.SetMouseCursor(CInt(value), m_MouseIcon, MyBase.Cursor)
			m_MousePointer = value
		End Set
	End Property

	Dim m_MouseIcon As System.Drawing.Bitmap
	''' <include file="DocImg.xml" path="Doc/VB6/MouseIcon/*"/>
	<DefaultValue(GetType(Bitmap), Nothing)>
	<VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
	<Browsable(False)>
	Public Shadows Property MouseIcon() As Bitmap
		Get
			Return m_MouseIcon
		End Get
		Set(Value As Bitmap)
			VB6Utils.SetMouseCursor(CInt(m_MousePointer), Value, MyBase.Cursor)
			m_MouseIcon = Value
		End Set
	End Property

	Public Shadows Event Click As VB6EventHandler
	Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
		MyBase.OnMouseClick(e)
		' Raised from OnMouseClick, so only mouse clicks reach the VB6 Click event.
		VB6EventDispatcher.Raise(Me, NameOf(Click))
	End Sub

	Public Shadows Event DblClick As VB6EventHandler
	Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
		MyBase.OnMouseDoubleClick(e)
		VB6EventDispatcher.Raise(Me, NameOf(DblClick))
	End Sub

	Public Shadows Event MouseDown As VB6MouseEventHandler
	Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
		MyBase.OnMouseDown(e)
		' VB6Utils converts the .NET mouse arguments and raises the VB6 MouseDown event under that
		' name.
		VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
	End Sub

	Public Shadows Event MouseUp As VB6MouseEventHandler
	Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
		MyBase.OnMouseUp(e)
		VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
	End Sub

	Public Shadows Event MouseMove As VB6MouseEventHandler
	Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
		MyBase.OnMouseMove(e)
		VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
	End Sub

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public ReadOnly Property hWnd As Integer
		Get
			' Reading Handle creates the window handle if it does not exist yet.
			Return Handle.ToInt32()
		End Get
	End Property

	' Return or Set the tooltiptext
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Property ToolTipText() As String
		Get
			Return VB6Utils.GetTooltip(Me)
		End Get
		Set(Value As String)
			VB6Utils.SetTooltip(Me, Value)
		End Set
	End Property

	Public Shadows Event KeyDown As VB6KeyEventHandler
	Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
		MyBase.OnKeyDown(e)
		' Only the KeyCode is passed to the VB6 dispatcher.
		VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), CInt(e.KeyCode))
	End Sub

	Public Shadows Event KeyUp As VB6KeyEventHandler
	Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
		MyBase.OnKeyUp(e)
		VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), CInt(e.KeyCode))
	End Sub

	Public Shadows Event KeyPress As VB6KeyPressEventHandler
	Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
		MyBase.OnKeyPress(e)
		' VB6Utils converts the key character and raises the VB6 KeyPress event.
		VB6Utils.DispatchKeyPressEvent(Me, e)
	End Sub

	Public Overloads Sub SetFocus()
		' VB6 callers use SetFocus; it calls the base Focus, whose result is discarded.
		MyBase.Focus()
	End Sub

	Public Shadows Event GotFocus As VB6EventHandler
	Protected Overrides Sub OnGotFocus(e As EventArgs)
		MyBase.OnGotFocus(e)
		VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
	End Sub
	Public Shadows Event LostFocus As VB6EventHandler
	Protected Overrides Sub OnLostFocus(e As EventArgs)
		MyBase.OnLostFocus(e)
		VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
	End Sub

	''' <include file="DocImg.xml" path="Doc/VB6/_Validating/*"/>
	Public Event Validate As VB6CancelEventHandler
	Protected Overrides Sub OnValidating(e As CancelEventArgs)
		MyBase.OnValidating(e)
		' VB6Utils raises Validate and carries its cancel result back into e.
		VB6Utils.DispatchValidate(Me, e)
	End Sub

	' On the MSCOMCTL.OCX ... they reference them but do nothing with them...
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	<Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
	<VB6Annotation(WarningID:=VB6WarningID.Object)>
	Public ReadOnly Property [Object]() As Object
		Get
			' Returns the control itself, so code that used the VB6 Object property keeps working.
			Return Me
		End Get
	End Property

	''' <include file="DocImg.xml" path="Doc/VB6/Help/*"/>
	<Localizable(True)>
	<Category("Help")>
	<DefaultValue(0)>
	Public Property HelpContextID() As Integer
	''' <include file="DocImg.xml" path="Doc/VB6/Help/*"/>
	<Localizable(True)>
	<Category("Help")>
	<DefaultValue(0)>
	Public Property WhatsThisHelpID() As Integer
	''' <include file="DocImg.xml" path="Doc/VB6/ShowWhatsThis/*"/>
	Public Sub ShowWhatsThis()
		' Uses the application help file and both help IDs, which default to 0.
		VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
	End Sub
	Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
		' The base handler, and so the .NET HelpRequested event, runs only when VB6Utils.ShowHelp
		' returns False.
		If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
	End Sub

	Private Sub AutomaticDragStart(data As DataObject)
		' With no selected node, no data is added, and the drag is abandoned when the format list
		' is empty.
		If SelectedNode IsNot Nothing Then data.SetData(DataFormats.Text, SelectedNode.Text)
	End Sub

	Private Sub AutomaticDragEnd(effect As DragDropEffects)
		' A drop that completed as a Move removes the selected node from the tree.
		If effect = DragDropEffects.Move AndAlso SelectedNode IsNot Nothing Then SelectedNode.Remove()
	End Sub

	''' <summary>
	''' Called in place of raising OLEDragOver when OLEDropMode is automatic; its body is empty.
	''' </summary>
	Private Sub AutomaticDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
	End Sub

	''' <summary>
	''' Called in place of raising OLEDragDrop when OLEDropMode is automatic; its body is empty.
	''' </summary>
	Private Sub AutomaticDragDrop(e As DragEventArgs)
	End Sub

	''' <include file="DocImg.xml" path="Doc/VB6/OLEStartDrag/*"/>
	Public Event OLEStartDrag As VB6OLEStartDragEventHandler
	''' <include file="DocImg.xml" path="Doc/VB6/OLECompleteDrag/*"/>
	Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
	''' <include file="DocImg.xml" path="Doc/VB6/OLEDragOver/*"/>
	Public Event OLEDragOver As VB6OLEDragOverEventHandler
	''' <include file="DocImg.xml" path="Doc/VB6/OLEGiveFeedback/*"/>
	Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
	''' <include file="DocImg.xml" path="Doc/VB6/OLEDragDrop/*"/>
	Public Event OLEDragDrop As VB6OLEDragDropEventHandler
	''' <include file="DocImg.xml" path="Doc/VB6/OLESetData/*"/>
	Public Event OLESetData As VB6OLESetDataEventHandler

	''' <summary>
	''' Manual by default, so automatic dragging happens only after OLEDragMode is set to
	''' vbOLEDragAutomatic.
	''' </summary>
	Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual
	''' <include file="DocImg.xml" path="Doc/VB6/OLEDragMode/*"/>
	<Category("Behavior")>
	<DefaultValue(GetType(VBRUN.OLEDragConstants), "0")>
	<Localizable(True)>
	Public Property OLEDragMode As VBRUN.OLEDragConstants
		Get
			Return m_OLEDragMode
		End Get
		Set(value As VBRUN.OLEDragConstants)
			m_OLEDragMode = value
		End Set
	End Property

	Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
	''' <include file="DocImg.xml" path="Doc/VB6/OLEDropMode/*"/>
	<Category("Behavior")>
	<Localizable(True)>
	<DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
	Public Property OLEDropMode As VBRUN.OLEDropConstants
		Get
			Return m_OLEDropMode
		End Get
		Set(value As VBRUN.OLEDropConstants)
			m_OLEDropMode = value
			' Drop handling is switched on for every mode other than vbOLEDropNone.
			AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
		End Set
	End Property

	'  We only allow dragging automatically if the OLEDragMode property
	'  is set to Automatic. Also ignore the drag unless the mouse is actually
	'  over the control.
	Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs) _
	Handles MyBase.MouseMove
		' This handles the base MouseMove event, so it runs alongside OnMouseMove. A drag starts
		' only once the pointer leaves the client area with a button held. AllowDrop is turned off
		' during the blocking DoDragDrop call so the control is not its own drop target, and
		' restored afterward.
		If OLEDragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then
			If Not ClientRectangle.Contains(e.Location) AndAlso e.Button <> MouseButtons.None Then
				Dim data As New DataObject()
				AutomaticDragStart(data)
				If data.GetFormats().Length = 0 Then Exit Sub
				Dim allowDrop_ = AllowDrop
				AllowDrop = False
				Dim effects = DoDragDrop(data, CType(Windows.Forms.DragDropEffects.Copy Or Windows.Forms.DragDropEffects.Move, Windows.Forms.DragDropEffects))
				AllowDrop = allowDrop_
				AutomaticDragEnd(effects)
			End If
		End If
	End Sub

	Public Sub OLEDrag()
		' Starts an OLE drag on request, whatever OLEDragMode is set to.
		VB6Utils.StartOLEDragDrop(Me)
	End Sub

	Protected Overrides Sub OnDragEnter(e As DragEventArgs)
		MyBase.OnDragEnter(e)
		ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
	End Sub

	Protected Overrides Sub OnDragOver(e As DragEventArgs)
		MyBase.OnDragOver(e)
		ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
	End Sub

	Protected Overrides Sub OnDragLeave(e As EventArgs)
		MyBase.OnDragLeave(e)
		' DragLeave carries no data or position, so empty DragEventArgs are built to feed the same
		' vbLeave path.
		Dim args = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
		ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
	End Sub

	''' <summary>
	''' In automatic drop mode the empty AutomaticDragOver is called instead of raising OLEDragOver;
	''' in all other modes the VB6 event is dispatched with the given state.
	''' </summary>
	Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
		If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
			AutomaticDragOver(e, state)
		Else
			VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
		End If
	End Sub

	Protected Overrides Sub OnDragDrop(e As DragEventArgs)
		' In automatic mode the base OnDragDrop is skipped, so the .NET DragDrop event is not
		' raised either.
		If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
			AutomaticDragDrop(e)
		Else
			MyBase.OnDragDrop(e)
			VB6Utils.DispatchOLEDragDropEvent(Me, e)
		End If
	End Sub

	''' <include file="DocImg.xml" path="Doc/VB6/DragIcon/*"/>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
	<VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
	Public Shadows Property DragIcon() As Image
		Get
			' Always returns Nothing; only assigning a non-Nothing image reaches
			' VB6Errors.UnsupportedMember.
			Return Nothing
		End Get
		Set(value As Image)
			If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
		End Set
	End Property

	''' <include file="DocImg.xml" path="Doc/VB6/DragMode/*"/>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<VB6Annotation(WarningID:=VB6WarningID.DragMode)>
	<Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
	Public Shadows Property DragMode() As VBRUN.DragModeConstants
		Get
			' Always reports vbManual; any other value passed to the setter goes to
			' VB6Errors.UnsupportedMember.
			Return VBRUN.DragModeConstants.vbManual
		End Get
		Set(value As VBRUN.DragModeConstants)
			If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
		End Set
	End Property

	''' <include file="DocImg.xml" path="Doc/VB6/Drag/*"/>
	<VB6Annotation(WarningID:=VB6WarningID.Drag)>
	<Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
	Public Shadows Sub Drag(Optional action As Object = Nothing)
		' Every call goes to VB6Errors.UnsupportedMember, whatever action is passed.
		VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
	End Sub

	' Events added for quality assurance checking. If in the VB 6.0 there is a event exactly as listed I have defined it.
	<VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
	<Obsolete("DragDrop event isn't supported.")>
	<Browsable(False)>
	Public Shadows Event DragDrop As VB6DragDropEventHandler
	''' <summary>
	''' Shadows the base DragOver event with the VB6 signature. Nothing in this class raises it, and
	''' drag-over notifications go through OLEDragOver instead.
	''' </summary>
	<VB6Annotation(WarningID:=VB6WarningID.DragOver)>
	<Obsolete("DragOver event isn't supported.")>
	<Browsable(False)>
	Public Shadows Event DragOver As VB6DragOverEventHandler
#End Region

End Class
