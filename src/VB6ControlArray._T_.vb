' Groups components of type T that share a name into an array keyed by their Short Index, kept
' sorted so that enumeration, LBound and UBound follow index order. The constructor takes the
' elements created at design time and records their indices. It uses the lowest-indexed element as
' the template. Load creates a new instance, names it, copies the template's properties and places
' it beside the template, either in its menu strip or in its parent control. Unload accepts only
' elements added by Load and detaches them from their form, menu or component container.
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Windows.Forms

Public Class VB6ControlArray(Of T As IVB6Component)
    Implements System.Collections.Generic.IEnumerable(Of T)

    ''' <summary>
    ''' Keys stay ascending, which LBound, UBound and the enumerator rely on; a repeated index
    ''' throws in the constructor.
    ''' </summary>
    Private m_Controls As New Generic.SortedDictionary(Of Short, T)
    ''' <summary>
    ''' Indices passed to the constructor; Unload refuses to remove these.
    ''' </summary>
    Private DesignTimeControlIndices As New List(Of Short)
    Private FirstElement As T
    Private m_Parent As Object

    Public Sub New(ByVal ParamArray controls() As T)
        For Each ctrl As T In controls
            Me.m_Controls.Add(ctrl.Index, ctrl)
            DesignTimeControlIndices.Add(ctrl.Index)
        Next

        ' LBound reads the smallest key, so the template is the lowest-indexed design-time
        ' element, and the constructor needs at least one control.
        FirstElement = Me.m_Controls(LBound)

        m_Name = VB6Utils.GetControlName(FirstElement)
    End Sub

    ' Properties
    Public ReadOnly Property Parent() As Object
        Get
            Return FirstElement.Parent
        End Get
    End Property

    Private m_Name As String
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public ReadOnly Property Count() As Short
        Get
            Return m_Controls.Count
        End Get
    End Property

    Public Function Item(ByVal index As Short) As T
        Dim ctrl As T = Nothing
        If m_Controls.TryGetValue(index, ctrl) Then
            Return ctrl
        End If

        Err.Raise(340, , String.Format("Control array element '{0}' doesn't exist", index))
        Return Nothing
    End Function
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Default Public ReadOnly Property _Default(ByVal index As Short) As T
        Get
            Return Item(index)
        End Get
    End Property

    Public Function LBound() As Short
        ' Keys come out ascending, so element 0 is the lowest index: keys 2, 5 and 9 give LBound 2
        ' and UBound 9.
        Dim iItems(m_Controls.Count - 1) As Short
        m_Controls.Keys.CopyTo(iItems, 0)

        Return iItems(0)
    End Function
    Public Function UBound() As Short
        Dim iItems(m_Controls.Count - 1) As Short
        m_Controls.Keys.CopyTo(iItems, 0)

        Return iItems(iItems.Length - 1)
    End Function
    Public Function GetEnumerator2() As System.Collections.IEnumerator
        Return GetEnumerator()
    End Function
    Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator2()
    End Function
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of T) Implements System.Collections.Generic.IEnumerable(Of T).GetEnumerator
        Return m_Controls.Values.GetEnumerator()
    End Function

    Public Sub Load(ByVal index As Short)
        ' Error 360 when the index is already taken.
        If m_Controls.ContainsKey(index) Then Err.Raise(360, , "Object already loaded")

        Dim ctrlType As Type = GetType(T)

        'ctor with the only parameter of type IContainer
        Dim ctor As ConstructorInfo = ctrlType.GetConstructor(New Type() {GetType(IContainer)})
        Dim ctrl As T
        ' A constructor taking IContainer receives the component container of the template's form,
        ' so the new instance registers with it as designer-created ones do; otherwise the
        ' parameterless constructor is used.
        If ctor IsNot Nothing Then
            Dim container As IVB6ComponentContainer = VB6Utils.GetComponentContainer(FirstElement)
            ctrl = CType(Activator.CreateInstance(GetType(T), container.ComponentsNET), T)
        Else
            'no ctor => it doesn't contain any thinkable reference
            ctor = GetType(T).GetConstructor(New Type() {})
            If ctor Is Nothing Then Throw New Exception("Unable to find the constructor")

            ctrl = CType(Activator.CreateInstance(GetType(T)), T)
        End If

        ' The name is the array name plus the index padded to three digits: array "Text1" and
        ' index 7 give "Text1_007".
        ctrl.Name = String.Format("{0}_{1:000}", Me.Name, index)
        m_Controls.Add(index, ctrl)

        ' BeginInit and EndInit bracket the property copy and placement, so an initializable
        ' instance sees all settings applied as one batch.
        If TypeOf ctrl Is ISupportInitialize Then CType(ctrl, ISupportInitialize).BeginInit()

        If TypeOf FirstElement Is VB6Menu Then
            Dim firstItem As VB6Menu = TryCast(FirstElement, VB6Menu)
            Dim ctrlItem As ToolStripMenuItem = TryCast(ctrl, ToolStripMenuItem)

            ' elementIndex holds the strip position of the last item of this array whose Index
            ' does not exceed the new one, and it stays -1 until the array's first item is met.
            Dim elementIndex As Integer = -1
            ' A menu shown as a separator can have no Owner of its own, so its strip is taken from
            ' its Separator item.
            Dim owner As ToolStrip = firstItem.Owner
            'MenuSeparator
            If owner Is Nothing AndAlso firstItem.Separator IsNot Nothing Then _
                    owner = firstItem.Separator.Owner

            For i As Integer = 0 To owner.Items.Count - 1 Step 1
                Dim itm As ToolStripItem = owner.Items.Item(i)
                Dim mnu As VB6Menu = TryCast(itm, VB6Menu)
                'MenuSeparator
                If TypeOf itm Is ToolStripSeparator Then mnu = TryCast(itm.Tag, VB6Menu)

                ' Once the array's run of items has begun, the first foreign item ends the scan;
                ' before that, foreign items are skipped, and a separator counts through the
                ' VB6Menu kept in its Tag.
                If mnu Is Nothing OrElse Not EqualStrings(VB6Utils.GetControlName(mnu), Me.Name) Then
                    If elementIndex >= 0 Then
                        Exit For
                    Else
                        Continue For
                    End If
                End If

                ' Example: items with indexes 0, 1 and 3 and Load(2): the scan stops at 3 with
                ' elementIndex on item 1, so the new item goes right after it.
                If mnu.Index > index Then Exit For

                elementIndex = i
            Next

            'Insert the control
            If elementIndex >= 0 Then
                owner.Items.Insert(elementIndex + 1, ctrlItem)
            Else
                ' Appended at the end of the strip when no item of this array was found.
                owner.Items.Add(ctrlItem)
            End If

            VB6Utils.CopyProperties(Me.FirstElement, ctrl, "*nonbrowsable*")
        Else
            ' Types implementing IVB6CopyProperties copy themselves from the template, and all
            ' others get the generic property copy.
            Dim cf As IVB6CopyProperties = TryCast(ctrl, IVB6CopyProperties)
            If cf IsNot Nothing Then
                cf.CopyFrom(Me.FirstElement)
            Else
                VB6Utils.CopyProperties(Me.FirstElement, ctrl, "*nonbrowsable*")
            End If

            If TypeOf ctrl Is Control Then
                Dim ctls As System.Windows.Forms.Control = TryCast(ctrl, Control)
                Dim srcctl As System.Windows.Forms.Control = TryCast(FirstElement, Control)
                ' New controls join the template's parent and start hidden, so the caller must
                ' show them.
                srcctl.Parent.Controls.Add(ctls)

                ctls.Visible = False
            End If
        End If

        If TypeOf ctrl Is ISupportInitialize Then CType(ctrl, ISupportInitialize).EndInit()

        ' A lightweight control causes the array's parent container to be invalidated.
        If TypeOf ctrl Is VB6LightweightControl Then CType(Me.Parent, IVB6ControlContainer).Invalidate()
    End Sub

    Public Sub Unload(ByVal index As Short)
        ' Item raises error 340 for an unknown index before the design-time check can raise 362.
        Dim ctrl As T = Item(index)

        If DesignTimeControlIndices.Contains(index) Then Err.Raise(362, , "Can't unload controls loaded at design time")

        m_Controls.Remove(index)

        If TypeOf ctrl Is System.Windows.Forms.Control Then
            Dim ctls As System.Windows.Forms.Control = TryCast(ctrl, System.Windows.Forms.Control)
            Dim frm As System.Windows.Forms.Form = ctls.FindForm()
            ctls.Parent.Controls.Remove(ctls)
            ' Removing a control that has children makes its form refresh.
            If ctls.HasChildren Then frm.Refresh()
            ctls.Dispose()
            'MenuSeparator
        ElseIf TypeOf ctrl Is VB6Menu Then
            Dim mnu As VB6Menu = TryCast(ctrl, VB6Menu)

            ' A menu shown as a separator is removed through its Separator, since that is the item
            ' placed in the strip.
            If mnu.Separator IsNot Nothing Then
                mnu.Separator.Owner.Items.Remove(mnu.Separator)
            Else
                mnu.Owner.Items.Remove(mnu)
            End If
        Else
            Dim ctls As System.ComponentModel.Component = TryCast(ctrl, System.ComponentModel.Component)

            ' The parent form is read before being cleared so that a lightweight component can
            ' still invalidate it.
            If ctls.Container IsNot Nothing Then ctls.Container.Remove(ctls)
            Dim ownerForm As IVB6ComponentContainer = Nothing
            If TypeOf ctls Is IVB6HasParentForm Then
                ownerForm = CType(ctls, IVB6HasParentForm).ParentForm
                CType(ctls, IVB6HasParentForm).ParentForm = Nothing
            End If

            If TypeOf ctrl Is VB6LightweightControl AndAlso ownerForm IsNot Nothing Then ownerForm.Invalidate()
        End If
    End Sub

End Class
