' Both collections hold the user control's related controls as a snapshot taken in the
' constructor. VB6ParentControls lists the container's children followed by the container itself.
' VB6ContainedControls copies ownerControl.Controls6 into itself.
Imports System.Windows.Forms

<VB6Object("VBRUN.ParentControls")>
Public Class VB6ParentControls
    Implements IEnumerable

    Dim Controls As New List(Of Control)

    Friend Sub New(ownerControl As VB6UserControl)
        Dim realControl As Control = ownerControl.Container
        ' The list is filled only here, so later changes to the container are not reflected. For
        ' example, with three children, Count is 4 and Item(3) is the container.
        Controls.AddRange(realControl.Controls.Cast(Of Control)())
        Controls.Add(realControl)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Controls.Count
        End Get
    End Property

    ''' <summary>
    ''' The index is zero-based, and an index outside 0 to Count-1 throws from List(Of T).
    ''' </summary>
    Default Public ReadOnly Property Item(index As Integer) As Object
        Get
            Return Controls(index)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Controls.GetEnumerator()
    End Function

    Public Property ParentControlsType As VBRUN.ParentControlsType = VBRUN.ParentControlsType.vbNoExtender

End Class

''' <summary>VB6 ContainedControls Collection for designer-based Usercontrols</summary>
<VB6Object("VBRUN.ContainedControls")>
Public Class VB6ContainedControls
    Inherits List(Of Control)

    Dim UserControl As VB6UserControl

    Friend Sub New(ownerControl As VB6UserControl)
        Me.UserControl = ownerControl
        For Each ctlChild As Control In ownerControl.Controls6
            Add(ctlChild)
        Next
    End Sub

End Class
