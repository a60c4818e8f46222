' Provides a menu bar whose visibility follows its top-level items and which moves the form's
' other content to make room for itself. A VB6Menu's Visible setter calls UpdateVisible.
' UpdateVisible asks IsMenuBarVisible whether any top-level item is shown and assigns the result
' to Visible. A real change then shifts every control and lightweight shape or line on the owning
' VB6Form by the bar's height.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

<VB6Object("VB.MainMenu", DefaultMember:="Enabled", IgnoreMembers:="WindowList|NegotiatePosition")> _
    <System.ComponentModel.DefaultEvent("Click")> _
Public Class VB6MainMenu
    Inherits MenuStrip

#Region "properties and methods"

    <Category("Appearance"), DefaultValue(True)> _
    Public Shadows Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            If m_Visible <> value Then
                m_Visible = value
                MyBase.Visible = value
                ' in VB6 the MainMenu makes room for itself in the layout of the container
                Dim frm As VB6Form = TryCast(Me.FindForm, VB6Form)
                If Not frm Is Nothing AndAlso Not VB6Utils.IsDesignMode Then
                    ' With a 24-pixel bar, showing it gives +24, so the content slides down below
                    ' it, and hiding gives -24 to take the space back. The change check above
                    ' keeps repeated assignments from shifting the content twice.
                    Dim delta As Integer = Functions.IIf(Of Integer)(value, Me.Height, -Me.Height)
                    Call MoveControls(frm, delta)
                    frm.Invalidate()
                End If
            End If
        End Set
    End Property
    Private m_Visible As Boolean = True

    Private Sub MoveControls(ByVal frm As VB6Form, ByVal deltaY As Integer)
        ' moving actual Controls up or down
        For Each ctl As Control In frm.Controls
            ctl.Top += deltaY
        Next
        Dim line As VB6Line
        For Each ctl As VB6LightweightControl In frm.LightweightControls
            Dim shp As VB6Shape = TryCast(ctl, VB6Shape)
            If Not shp Is Nothing Then
                shp.Top += deltaY
            Else
                ' Any lightweight control that isn't a VB6Shape is handled as a VB6Line and moved
                ' by both of its endpoints.
                line = DirectCast(ctl, VB6Line)
                line.Y1 += deltaY
                line.Y2 += deltaY
            End If
        Next
    End Sub

    ' the Visible property of the VB6MainMenu is managed automatically
    Friend Sub UpdateVisible()
        If Not VB6Utils.IsDesignMode AndAlso Me.FindForm IsNot Nothing Then
            Visible = IsMenuBarVisible()
        End If
    End Sub

    ''' <summary>
    ''' If no item qualifies, the loop ends without a Return, so the function yields the Boolean
    ''' default of False.
    ''' </summary>
    Friend Function IsMenuBarVisible() As Boolean
        For Each item As ToolStripItem In Me.Items
            If TypeOf item Is VB6Menu Then
                ' filter top level VB6Menu items
                If Not DirectCast(item, VB6Menu).Visible Then Continue For
                Return True
            ElseIf item.Visible Then
                Return True
            End If
        Next
    End Function

#End Region

End Class
