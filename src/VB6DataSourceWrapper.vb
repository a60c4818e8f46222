' Keeps one wrapper per ADODB recordset in a shared table of weak references and relays the
' recordset's events to bound controls and listeners. Create returns the live wrapper for a
' recordset or builds a new one. When a new recordset arrives for a data source that is already
' wrapped, the old entry is dropped and the old wrapper's bound controls are assigned the data
' source again. Before a move, control values are written into the recordset fields, and after it
' the controls are refreshed from the new record. A requery raises DataSourceOpen and a close
' raises DataSourceClose.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Public Class VB6DataSourceWrapper
    Implements IVB6DataSource

    Private DataSource As Object
    Private WithEvents m_Recordset As ADODB.Recordset
    Private m_BoundControls As New List(Of IVB6BoundControl)

    ''' <summary>
    ''' Weak references let a wrapper be collected once nothing else holds it, and dead entries stay
    ''' in the table until PurgeDictionary removes them.
    ''' </summary>
    Private Shared Wrappers As New Dictionary(Of ADODB.Recordset, WeakReference)

    Public Shared Function Create(ByVal recordset As ADODB.Recordset, Optional ByVal dataSource As Object = Nothing) As VB6DataSourceWrapper
        ' The purge only runs above 50 entries: with 51 entries, the next Create scans the table
        ' and drops every entry whose wrapper was collected.
        If Wrappers.Count > 50 Then
            PurgeDictionary()
        End If

        Dim wrapper As VB6DataSourceWrapper = Nothing
        Dim rWeakRef As WeakReference = Nothing
        If Wrappers.TryGetValue(recordset, rWeakRef) Then
            wrapper = TryCast(rWeakRef.Target, VB6DataSourceWrapper)
        End If

        If wrapper Is Nothing Then
            ' This runs before the new wrapper is registered and also removes the old wrapper's
            ' entry, so only the new recordset stays mapped for this data source.
            Dim oldWrapper = GetWrapperByDataSource(dataSource)

            wrapper = New VB6DataSourceWrapper(recordset, dataSource)
            Wrappers(recordset) = New WeakReference(wrapper)

            If oldWrapper IsNot Nothing Then
                ' Iterating a copy keeps the loop valid even if assigning DataSource changes the
                ' old wrapper's list.
                Dim oldBoundControls As New List(Of IVB6BoundControl)(oldWrapper.BoundControls)
                For Each boundControl As IVB6BoundControl In oldBoundControls
                    boundControl.DataSource = dataSource
                Next
            End If
        End If

        Return wrapper
    End Function

    ''' <summary>
    ''' Matches the data source by reference and takes the first live wrapper found. Returns Nothing
    ''' when the data source is Nothing or nothing matches.
    ''' </summary>
    Private Shared Function GetWrapperByDataSource(ByVal dataSource As Object) As VB6DataSourceWrapper
        If dataSource Is Nothing Then
            Return Nothing
        End If

        Dim wrapper As VB6DataSourceWrapper = Nothing
        Dim recordset As ADODB.Recordset = Nothing
        For Each pair As KeyValuePair(Of ADODB.Recordset, WeakReference) In Wrappers
            Dim tmpWrapper = TryCast(pair.Value.Target, VB6DataSourceWrapper)
            If tmpWrapper IsNot Nothing Then
                If tmpWrapper.DataSource Is dataSource Then
                    wrapper = tmpWrapper
                    recordset = pair.Key
                    Exit For
                End If
            End If
        Next

        If recordset IsNot Nothing Then
            Wrappers.Remove(recordset)
        End If

        Return wrapper
    End Function

    Private Shared Sub PurgeDictionary()
        Dim keys As New List(Of ADODB.Recordset)

        ' Keys are gathered first and removed in a second loop, because a Dictionary cannot be
        ' changed while it is enumerated.
        For Each pair As KeyValuePair(Of ADODB.Recordset, WeakReference) In Wrappers
            Dim tmpWrapper = TryCast(pair.Value.Target, VB6DataSourceWrapper)
            If tmpWrapper Is Nothing Then
                keys.Add(pair.Key)
            End If
        Next

        For Each recordset As ADODB.Recordset In keys
            Wrappers.Remove(recordset)
        Next
    End Sub

    Public Sub New(ByVal recordset As ADODB.Recordset, ByVal dataSource As Object)
        m_Recordset = recordset
        Me.DataSource = dataSource
    End Sub

    Public ReadOnly Property Recordset() As ADODB.Recordset
        Get
            Return m_Recordset
        End Get
    End Property

    Private Sub Recordset_MoveComplete(ByVal adReason As ADODB.EventReasonEnum, ByVal pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles m_Recordset.MoveComplete
        UpdateBoundControls(adStatus)
    End Sub

    ''' <summary>
    ''' Before leaving the current record, pending control values are written into its fields, so
    ''' edits reach the record they were made on.
    ''' </summary>
    Private Sub Recordset_WillMove(ByVal adReason As ADODB.EventReasonEnum, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles m_Recordset.WillMove
        UpdateRecordsetFields(adStatus)
    End Sub

    Private Sub Recordset_RecordsetChangeComplete(ByVal adReason As ADODB.EventReasonEnum, ByVal pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles m_Recordset.RecordsetChangeComplete
        If adReason = ADODB.EventReasonEnum.adRsnRequery Then
            OnDataSourceOpen()
        ElseIf adReason = ADODB.EventReasonEnum.adRsnClose Then
            OnDataSourceClose()
        End If
    End Sub

    Private Property UnderlyingRecordset() As Object Implements IVB6DataSource.UnderlyingRecordset
        Get
            Return Me.Recordset
        End Get
        Set(ByVal value As Object)
            ' Assigning a WithEvents field moves the event handlers to the new recordset. A value
            ' that is not a recordset leaves the field Nothing.
            m_Recordset = TryCast(value, ADODB.Recordset)
        End Set
    End Property

    Protected ReadOnly Property BoundControls() As List(Of IVB6BoundControl) Implements IVB6DataSource.BoundControls
        Get
            Return m_BoundControls
        End Get
    End Property

    Public Event DataSourceOpen As EventHandler Implements IVB6DataSource.DataSourceOpen
    Protected Overridable Sub OnDataSourceOpen()
        RaiseEvent DataSourceOpen(Me, EventArgs.Empty)
    End Sub

    Public Event DataSourceClose As EventHandler Implements IVB6DataSource.DataSourceClose
    Protected Overridable Sub OnDataSourceClose()
        RaiseEvent DataSourceClose(Me, EventArgs.Empty)
    End Sub

    Private Sub UpdateBoundControl(ByVal ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateBoundControl
        VB6Utils.UpdateBoundControl(Recordset, ctrl)
    End Sub

    Private Sub UpdateDataSource(ByVal ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateDataSource
        VB6Utils.UpdateDataSource(Recordset, ctrl, BoundControls)
    End Sub

    Private Sub UpdateBoundControls(ByRef adStatus As ADODB.EventStatusEnum)
        For Each ctrl As IVB6BoundControl In BoundControls
            Try
                VB6Utils.UpdateBoundControl(Recordset, ctrl)
            Catch ex As Exception
                ' The exception is swallowed, and the loop goes on, so the remaining controls are
                ' still refreshed and only the status reports the failure.
                adStatus = ADODB.EventStatusEnum.adStatusErrorsOccurred
            End Try
        Next
    End Sub

    Private Sub UpdateRecordsetFields(ByRef adStatus As ADODB.EventStatusEnum)
        For Each ctrl As IVB6BoundControl In BoundControls
            VB6Utils.UpdateDataSource(Recordset, ctrl, Nothing)
            ' The flag is cleared after each control's value has been copied into the recordset.
            ctrl.DataChanged = False
        Next
    End Sub

End Class
