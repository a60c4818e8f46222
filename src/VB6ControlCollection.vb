' Presents the controls of a form or container as one flat collection in the VB6 style, rebuilt on
' every access. GetControls walks the control tree depth first, descending into
' IVB6ControlContainer children but not into user controls. For a VB6Form it then appends the
' form's non-visual components and replaces the main menu strip with every menu item beneath it.
' Count, the indexers and name lookup all work on that fresh list, so indices shift as controls
' come and go. Add creates a component from a type name at run time, and Remove detaches one by
' index or name.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class VB6ControlCollection

    Implements IEnumerable

    Friend ReadOnly Parent As Control
    Friend Sub New(ByVal parentControl As Control)
        Me.Parent = parentControl
    End Sub

    Private Function GetControls() As List(Of Object)
        Return GetControls(Me.Parent)
    End Function

    Private Function GetControls(ByVal parentControl As Control) As List(Of Object)
        Dim ctrls As New List(Of Object)

        For Each ctrl As Control In parentControl.Controls
            ' The MDI client area itself is left out of the list.
            If Not TypeOf ctrl Is MdiClient Then _
                    ctrls.Add(ctrl)

            ' Each container is listed before its contents, so a frame precedes its children in
            ' index order; a user control is listed but its inner controls are not.
            If TypeOf ctrl Is IVB6ControlContainer AndAlso _
                    Not TypeOf ctrl Is VB6UserControl Then _
                        ctrls.AddRange(GetControls(ctrl))
        Next

        Dim frm As VB6Form = TryCast(parentControl, VB6Form)
        If frm IsNot Nothing Then
            For Each comp As Object In frm.Components6
                ctrls.Add(comp)
            Next

            Dim mnu As VB6MainMenu = TryCast(frm.MainMenuStrip, VB6MainMenu)
            If mnu IsNot Nothing Then
                ' The strip is replaced by its items, with each submenu's items listed directly
                ' after that submenu.
                ctrls.Remove(mnu)
                ctrls.AddRange(GetMenuItems(mnu))
            End If
        End If

        Return ctrls
    End Function

    Private Function GetMenuItems(ByVal mainMenu As VB6MainMenu) As List(Of Object)
        Dim mnus As New List(Of Object)

        For Each mnu As Object In mainMenu.Items
            mnus.Add(mnu)
            If TypeOf mnu Is VB6Menu Then mnus.AddRange(GetMenuItems(CType(mnu, VB6Menu)))
        Next

        Return mnus
    End Function
    Private Function GetMenuItems(ByVal subMenu As VB6Menu) As List(Of Object)
        Dim mnus As New List(Of Object)

        For Each mnu As Object In subMenu.DropDownItems
            mnus.Add(mnu)
            If TypeOf mnu Is VB6Menu Then mnus.AddRange(GetMenuItems(CType(mnu, VB6Menu)))
        Next

        Return mnus
    End Function


    Public ReadOnly Property Count() As Integer
        Get
            ' Each call rebuilds the whole list, so a loop over Count and Item walks the tree on
            ' every access.
            Return GetControls.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetControls.GetEnumerator
    End Function

    Public Sub Add(ByVal ctrl As Control)
        Me.Parent.Controls.Add(ctrl)
    End Sub

    Public Function Add(ByVal typeName As String, ByVal name As String, Optional ByVal container As Control = Nothing) As Component
        Dim compType As Type = VB6TypeNameToNetType(typeName)
        If compType Is Nothing Then
            ' Error 711 for an unknown type name, and error 727 for a name already used by a
            ' listed control or component.
            Err.Raise(711, , String.Format("Invalid class string.{0}Looking for object with ProgID:{1}", vbCrLf, typeName))
        Else
            If GetControlByName(name) IsNot Nothing _
                    Then Err.Raise(727, , String.Format("There is already a control with the name '{0}'", name))
        End If

        ' A component with an IContainer constructor, such as a timer, joins the form's container,
        ' as VB6ControlArray.Load does; any other takes a public parameterless constructor.
        Dim owner As IVB6ComponentContainer = TryCast(Me.Parent, IVB6ComponentContainer)
        Dim comp As IVB6Component
        If owner IsNot Nothing AndAlso compType.GetConstructor({GetType(IContainer)}) IsNot Nothing Then
            comp = TryCast(Activator.CreateInstance(compType, owner.ComponentsNET), IVB6Component)
        Else
            ' False is the nonPublic flag of CreateInstance, so only a public parameterless
            ' constructor is accepted.
            comp = TryCast(Activator.CreateInstance(compType, False), IVB6Component)
        End If
        ' Components that are not controls are placed nowhere; those with IVB6HasParentForm are
        ' only linked to the parent below.
        Dim ctrl As Control = TryCast(comp, Control)

        If TypeOf comp Is ISupportInitialize Then CType(comp, ISupportInitialize).BeginInit()
        comp.Name = name

        If ctrl Is Nothing Then
            'Components don't have a parent
            If TypeOf comp Is IVB6HasParentForm Then _
                    CType(comp, IVB6HasParentForm).ParentForm = TryCast(Me.Parent, IVB6ComponentContainer)
        Else
            'They are added to the parent form
            ctrl.Visible = False
            ' New controls start hidden and go into the given container when there is one,
            ' otherwise into the parent.
            If container Is Nothing Then
                Me.Parent.Controls.Add(ctrl)
            Else
                container.Controls.Add(ctrl)
            End If
        End If

        If TypeOf comp Is ISupportInitialize Then CType(comp, ISupportInitialize).EndInit()

        ' Expects a lightweight component to implement IVB6HasParentForm with its form already
        ' set.
        If TypeOf comp Is VB6LightweightControl Then CType(comp, IVB6HasParentForm).ParentForm.Invalidate()

        Return CType(comp, Component)
    End Function

    Public Sub Remove(ByVal index As Integer)
        ' The index is 0-based into the same flattened list that Item uses.
        RemoveComponent(CType(Me.Item(index), Component))
    End Sub
    Public Sub Remove(ByVal name As String)
        RemoveComponent(CType(Me.Item(name), Component))
    End Sub

    Private Sub RemoveComponent(ByVal comp As Component)
        Dim ctrl As Control = TryCast(comp, Control)
        If ctrl IsNot Nothing Then
            Dim frm As Form = ctrl.FindForm
            ' Controls leave their parent's Controls, while other components leave the form's
            ' Components6 instead.
            ctrl.Parent.Controls.Remove(ctrl)
            If ctrl.HasChildren Then frm.Refresh()

        ElseIf TypeOf comp Is IVB6HasParentForm Then
            Dim ownerForm As IVB6ComponentContainer = CType(comp, IVB6HasParentForm).ParentForm
            ownerForm.Components6.Remove(comp)

            If TypeOf comp Is VB6LightweightControl Then ownerForm.Invalidate()
        End If
    End Sub

    <DispId(0)> Default Public ReadOnly Property Item(ByVal index As Integer) As Object
        Get
            ' 0-based, so Item(0) is the first entry of the walk.
            Return GetControls.Item(index)
        End Get
    End Property
    <DispId(0)> Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Dim v As Object = GetControlByName(name)
            If v Is Nothing Then Err.Raise(730, , String.Format("Control '{0}' not found", name))
            Return v
        End Get
    End Property

    Private Function GetControlByName(ByVal name As String) As Object
        ' Entries that are neither a Control nor an IVB6Component are skipped, and the first entry
        ' whose name matches is returned.
        For Each ctrl As Object In GetControls()
            If TypeOf ctrl Is Control Then
                If CType(ctrl, Control).Name <> name Then Continue For
            ElseIf TypeOf ctrl Is IVB6Component Then
                If CType(ctrl, IVB6Component).Name <> name Then Continue For
            Else
                Continue For
            End If

            Return ctrl
        Next

        Return Nothing
    End Function

End Class
