' Connects ADO data events to a shared dispatch scheme, with one dispatcher class per event
' signature. Each class has three methods that use the same positional Object array. EventHandler
' and Raise pack the event's parameters into that array. EventHandler passes it to
' Interceptor.DispatchEvent, and Raise passes it to VB6Utils.DispatchEvent along with a sender and
' event name. The Dispatch override unpacks the array, calls either a plain handler or an indexed
' ArrayEventHandler, and stores the ByRef values back into the array. Changes made by a handler
' reach the original caller only through those array slots, so all three methods in a class must
' agree on slot order.
Option Explicit On
Option Strict On

Imports ADODB

Namespace Events

    ''' <summary>
    ''' The array has seven slots: 0 ErrorNumber, 1 Description, 2 Scode, 3 Source, 4 HelpFile, 5
    ''' HelpContext, 6 fCancelDisplay. Slots 1 and 6 are the only ones copied back after dispatch,
    ''' matching the two ByRef parameters.
    ''' </summary>
    Public Class VB6AdoDataErrorEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' The sign of index selects the delegate type. For example, index -1 casts handler to
        ''' VB6AdoDataErrorEventHandler, while index 0 or 3 casts it to ArrayEventHandler and passes
        ''' the index first. If the handler is the wrong delegate type for the chosen branch, CType
        ''' throws InvalidCastException before any handler code runs.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            ' CType from Object converts the boxed value. A slot holding Nothing becomes 0 here,
            ' False for the Boolean slot, and Nothing for the String slots, rather than throwing.
            Dim ErrorNumber As Integer = CType(args(0), Integer)
            Dim Description As String = CType(args(1), String)
            Dim Scode As Integer = CType(args(2), Integer)
            Dim Source As String = CType(args(3), String)
            Dim HelpFile As String = CType(args(4), String)
            Dim HelpContext As Integer = CType(args(5), Integer)
            Dim fCancelDisplay As Boolean = CType(args(6), Boolean)

            ' Any non-negative index, including 0, takes the array branch, so only negative values
            ' mean a single, non-indexed handler.
            If index < 0 Then
                CType(handler, VB6AdoDataErrorEventHandler).Invoke( _
                    ErrorNumber, _
                    Description, _
                    Scode, _
                    Source, _
                    HelpFile, _
                    HelpContext, _
                    fCancelDisplay _
                )
            Else
                ' The delegate takes index ByRef, but Dispatch receives index ByVal and the array
                ' has no slot for it. Any change the handler makes to index is therefore lost when
                ' this call returns.
                CType(handler, ArrayEventHandler).Invoke( _
                    index, _
                    ErrorNumber, _
                    Description, _
                    Scode, _
                    Source, _
                    HelpFile, _
                    HelpContext, _
                    fCancelDisplay _
                )
            End If

            ' fCancelDisplay is a local value-type copy, so a handler's change reaches the caller
            ' only through this store back into args. Description, also ByRef, is written back the
            ' same way.
            args(1) = Description
            args(6) = fCancelDisplay
        End Sub

        ''' <summary>
        ''' This instance entry point has the same shape as the DataError event. It packs the
        ''' values, hands the array to Interceptor.DispatchEvent, and then copies slots 1 and 6 back
        ''' into its own ByRef parameters.
        ''' </summary>
        Public Sub EventHandler( _
            ByVal ErrorNumber As Integer, _
            ByRef Description As String, _
            ByVal Scode As Integer, _
            ByVal Source As String, _
            ByVal HelpFile As String, _
            ByVal HelpContext As Integer, _
            ByRef fCancelDisplay As Boolean _
        )
            ' Slot order must match the indices Dispatch reads. Value types are boxed copies, so a
            ' later change can arrive only by replacing an array element.
            Dim args() As Object = New Object() { _
                ErrorNumber, _
                Description, _
                Scode, _
                Source, _
                HelpFile, _
                HelpContext, _
                fCancelDisplay _
            }

            Interceptor.DispatchEvent(args)

            ' If no handler replaced slot 1 or slot 6, the caller gets back the same values it
            ' passed in.
            Description = CType(args(1), String)
            fCancelDisplay = CType(args(6), Boolean)
        End Sub

        ''' <summary>
        ''' This shared entry point works like EventHandler, but the event source and event name are
        ''' passed explicitly to VB6Utils.DispatchEvent instead of going through Interceptor.
        ''' </summary>
        Public Shared Sub Raise( _
            ByVal sender As IVB6Component, _
            ByVal eventName As String, _
            ByVal ErrorNumber As Integer, _
            ByRef Description As String, _
            ByVal Scode As Integer, _
            ByVal Source As String, _
            ByVal HelpFile As String, _
            ByVal HelpContext As Integer, _
            ByRef fCancelDisplay As Boolean _
        )
            Dim args() As Object = New Object() { _
                ErrorNumber, _
                Description, _
                Scode, _
                Source, _
                HelpFile, _
                HelpContext, _
                fCancelDisplay _
            }

            ' The read-backs that follow must come after this call, because only then does the
            ' array hold any handler changes.
            VB6Utils.DispatchEvent(sender, eventName, args)

            Description = CType(args(1), String)
            fCancelDisplay = CType(args(6), Boolean)
        End Sub

        ''' <summary>
        ''' This indexed form of the handler adds a leading index ahead of the seven event values,
        ''' in the same order as the array slots.
        ''' </summary>
        Public Delegate Sub ArrayEventHandler _
        ( _
            ByRef index As Short, _
            ByVal ErrorNumber As Integer, _
            ByRef Description As String, _
            ByVal Scode As Integer, _
            ByVal Source As String, _
            ByVal HelpFile As String, _
            ByVal HelpContext As Integer, _
            ByRef fCancelDisplay As Boolean _
        )
    End Class

    ''' <summary>
    ''' The array has three slots: 0 fMoreData, 1 adStatus, 2 pRecordset. Both slot 0 and slot 1 are
    ''' ByRef, so both are copied back after dispatch.
    ''' </summary>
    Public Class VB6EndOfRecordsetEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' Slot 2 is cast to Recordset. A slot holding a different object type throws
        ''' InvalidCastException, while Nothing passes through as Nothing.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            Dim fMoreData As Boolean = CType(args(0), Boolean)
            Dim adStatus As EventStatusEnum = CType(args(1), EventStatusEnum)
            Dim pRecordset As Recordset = CType(args(2), Recordset)

            If index < 0 Then
                CType(handler, VB6EndOfRecordsetEventHandler).Invoke( _
                    fMoreData, _
                    adStatus, _
                    pRecordset _
                )
            Else
                CType(handler, ArrayEventHandler).Invoke( _
                    index, _
                    fMoreData, _
                    adStatus, _
                    pRecordset _
                )
            End If

            ' pRecordset is not stored back. A handler can change the recordset object it
            ' receives, but it cannot replace which object the caller holds.
            args(0) = fMoreData
            args(1) = adStatus
        End Sub

        ''' <summary>
        ''' Copying back both fMoreData and adStatus lets a handler report more data and change the
        ''' event status in a single dispatch.
        ''' </summary>
        Public Sub EventHandler( _
            ByRef fMoreData As Boolean, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            Dim args() As Object = New Object() { _
                fMoreData, _
                adStatus, _
                pRecordset _
            }

            ' The array is passed by reference to the array object, so element replacements made
            ' during dispatch are visible in the read-back below.
            Interceptor.DispatchEvent(args)

            fMoreData = CType(args(0), Boolean)
            adStatus = CType(args(1), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' This mirrors EventHandler but is routed through VB6Utils.DispatchEvent with an explicit
        ''' sender and event name. The slot indices match Dispatch, 0 and 1 for the read-back.
        ''' </summary>
        Public Shared Sub Raise( _
            ByVal sender As IVB6Component, _
            ByVal eventName As String, _
            ByRef fMoreData As Boolean, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            Dim args() As Object = New Object() { _
                fMoreData, _
                adStatus, _
                pRecordset _
            }

            VB6Utils.DispatchEvent(sender, eventName, args)

            fMoreData = CType(args(0), Boolean)
            adStatus = CType(args(1), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' The handler receives the index first and then the three event values in slot order.
        ''' </summary>
        Public Delegate Sub ArrayEventHandler _
        ( _
            ByRef index As Short, _
            ByRef fMoreData As Boolean, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
    End Class

    ''' <summary>
    ''' The array has five slots: 0 cFields, 1 Fields, 2 pError, 3 adStatus, 4 pRecordset.
    ''' EventHandler and Raise read back slots 1 and 3, and Dispatch stores only slot 3.
    ''' </summary>
    Public Class VB6FieldChangeCompleteEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' Dispatch uses the same index rule as the other dispatchers, where a negative index means
        ''' a plain VB6FieldChangeCompleteEventHandler.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            Dim cFields As Integer = CType(args(0), Integer)
            ' Fields is kept as a plain Object without a cast, so whatever the slot holds is
            ' passed on, Nothing included, without any conversion that could fail.
            Dim Fields As Object = args(1)
            ' Error is bracketed because it is a Visual Basic keyword. A slot holding Nothing
            ' yields a Nothing pError rather than an exception.
            Dim pError As [Error] = CType(args(2), [Error])
            Dim adStatus As EventStatusEnum = CType(args(3), EventStatusEnum)
            Dim pRecordset As Recordset = CType(args(4), Recordset)

            If index < 0 Then
                CType(handler, VB6FieldChangeCompleteEventHandler).Invoke( _
                    cFields, _
                    Fields, _
                    pError, _
                    adStatus, _
                    pRecordset _
                )
            Else
                CType(handler, ArrayEventHandler).Invoke( _
                    index, _
                    cFields, _
                    Fields, _
                    pError, _
                    adStatus, _
                    pRecordset _
                )
            End If

            ' Only adStatus is written back here. Slot 1 keeps the Fields value it held when
            ' Dispatch began.
            args(3) = adStatus
        End Sub

        ''' <summary>
        ''' Fields and adStatus are ByRef and are refreshed from slots 1 and 3 after
        ''' Interceptor.DispatchEvent returns.
        ''' </summary>
        Public Sub EventHandler( _
            ByVal cFields As Integer, _
            ByRef Fields As Object, _
            ByVal pError As [Error], _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            Dim args() As Object = New Object() { _
                cFields, _
                Fields, _
                pError, _
                adStatus, _
                pRecordset _
            }

            Interceptor.DispatchEvent(args)

            ' Fields is assigned without a cast because both sides are Object. The other slots are
            ' ByVal and are not read back.
            Fields = args(1)
            adStatus = CType(args(3), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' The array layout and read-back indices are the same as in EventHandler. The only
        ''' difference is routing through VB6Utils.DispatchEvent with sender and eventName.
        ''' </summary>
        Public Shared Sub Raise( _
            ByVal sender As IVB6Component, _
            ByVal eventName As String, _
            ByVal cFields As Integer, _
            ByRef Fields As Object, _
            ByVal pError As [Error], _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            Dim args() As Object = New Object() { _
                cFields, _
                Fields, _
                pError, _
                adStatus, _
                pRecordset _
            }

            VB6Utils.DispatchEvent(sender, eventName, args)

            Fields = args(1)
            adStatus = CType(args(3), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' The handler receives the index first and then the five event values in slot order.
        ''' </summary>
        Public Delegate Sub ArrayEventHandler _
        ( _
            ByRef index As Short, _
            ByVal cFields As Integer, _
            ByRef Fields As Object, _
            ByVal pError As [Error], _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
    End Class

    ''' <summary>
    ''' The array has five slots: 0 adReason, 1 cRecords, 2 pError, 3 adStatus, 4 pRecordset.
    ''' adStatus is the only ByRef value, so slot 3 is the only one copied back.
    ''' </summary>
    Public Class VB6RecordChangeCompleteEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' Negative index calls VB6RecordChangeCompleteEventHandler, and zero or above calls
        ''' ArrayEventHandler with the index passed first.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            ' Slot 0 must hold a value convertible to EventReasonEnum. A plain Integer converts
            ' even if it matches no named member.
            Dim adReason As EventReasonEnum = CType(args(0), EventReasonEnum)
            Dim cRecords As Integer = CType(args(1), Integer)
            Dim pError As [Error] = CType(args(2), [Error])
            Dim adStatus As EventStatusEnum = CType(args(3), EventStatusEnum)
            Dim pRecordset As Recordset = CType(args(4), Recordset)

            If index < 0 Then
                CType(handler, VB6RecordChangeCompleteEventHandler).Invoke( _
                    adReason, _
                    cRecords, _
                    pError, _
                    adStatus, _
                    pRecordset _
                )
            Else
                CType(handler, ArrayEventHandler).Invoke( _
                    index, _
                    adReason, _
                    cRecords, _
                    pError, _
                    adStatus, _
                    pRecordset _
                )
            End If

            ' Writing back slot 3 lets the status chosen by the handler reach whoever supplied the
            ' array.
            args(3) = adStatus
        End Sub

        Public Sub EventHandler( _
            ByVal adReason As EventReasonEnum, _
            ByVal cRecords As Integer, _
            ByVal pError As [Error], _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            ' Slot order here must match the indices used in Dispatch, with adStatus at 3.
            Dim args() As Object = New Object() { _
                adReason, _
                cRecords, _
                pError, _
                adStatus, _
                pRecordset _
            }

            Interceptor.DispatchEvent(args)

            ' After dispatch, only slot 3 is read. Changes made to other slots are not returned to
            ' the caller.
            adStatus = CType(args(3), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' This is the shared counterpart of EventHandler, with the same layout but dispatched
        ''' through VB6Utils using sender and eventName.
        ''' </summary>
        Public Shared Sub Raise( _
            ByVal sender As IVB6Component, _
            ByVal eventName As String, _
            ByVal adReason As EventReasonEnum, _
            ByVal cRecords As Integer, _
            ByVal pError As [Error], _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            Dim args() As Object = New Object() { _
                adReason, _
                cRecords, _
                pError, _
                adStatus, _
                pRecordset _
            }

            VB6Utils.DispatchEvent(sender, eventName, args)

            adStatus = CType(args(3), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' The handler receives the index first and then the five event values in slot order.
        ''' </summary>
        Public Delegate Sub ArrayEventHandler _
        ( _
            ByRef index As Short, _
            ByVal adReason As EventReasonEnum, _
            ByVal cRecords As Integer, _
            ByVal pError As [Error], _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
    End Class

    ''' <summary>
    ''' The array has four slots: 0 adReason, 1 pError, 2 adStatus, 3 pRecordset. Because this
    ''' layout has no count slot, adStatus sits at index 2 rather than 3.
    ''' </summary>
    Public Class VB6RecordsetChangeCompleteEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' Negative index calls VB6RecordsetChangeCompleteEventHandler, and any other value calls
        ''' ArrayEventHandler with the index passed first.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            Dim adReason As EventReasonEnum = CType(args(0), EventReasonEnum)
            Dim pError As [Error] = CType(args(1), [Error])
            Dim adStatus As EventStatusEnum = CType(args(2), EventStatusEnum)
            Dim pRecordset As Recordset = CType(args(3), Recordset)

            If index < 0 Then
                CType(handler, VB6RecordsetChangeCompleteEventHandler).Invoke( _
                    adReason, _
                    pError, _
                    adStatus, _
                    pRecordset _
                )
            Else
                CType(handler, ArrayEventHandler).Invoke( _
                    index, _
                    adReason, _
                    pError, _
                    adStatus, _
                    pRecordset _
                )
            End If

            ' Slot 2 is the only value stored back, matching the single ByRef parameter.
            args(2) = adStatus
        End Sub

        Public Sub EventHandler( _
            ByVal adReason As EventReasonEnum, _
            ByVal pError As [Error], _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            ' These positions must stay aligned with Dispatch, in particular adStatus at 2.
            Dim args() As Object = New Object() { _
                adReason, _
                pError, _
                adStatus, _
                pRecordset _
            }

            Interceptor.DispatchEvent(args)

            adStatus = CType(args(2), EventStatusEnum)
        End Sub

        Public Shared Sub Raise( _
            ByVal sender As IVB6Component, _
            ByVal eventName As String, _
            ByVal adReason As EventReasonEnum, _
            ByVal pError As [Error], _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            Dim args() As Object = New Object() { _
                adReason, _
                pError, _
                adStatus, _
                pRecordset _
            }

            ' Raise reads slot 2 back only after VB6Utils.DispatchEvent returns.
            VB6Utils.DispatchEvent(sender, eventName, args)

            adStatus = CType(args(2), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' The handler receives the index first and then the four event values in slot order.
        ''' </summary>
        Public Delegate Sub ArrayEventHandler _
        ( _
            ByRef index As Short, _
            ByVal adReason As EventReasonEnum, _
            ByVal pError As [Error], _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
    End Class

    ''' <summary>
    ''' The array has four slots: 0 cFields, 1 Fields, 2 adStatus, 3 pRecordset. EventHandler and
    ''' Raise read back slots 1 and 2, while Dispatch stores only slot 2.
    ''' </summary>
    Public Class VB6WillChangeFieldEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' Negative index calls VB6WillChangeFieldEventHandler, and zero or above calls
        ''' ArrayEventHandler with the index passed first.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            Dim cFields As Integer = CType(args(0), Integer)
            ' Fields is passed on without a cast, so any object or Nothing in slot 1 reaches the
            ' handler unchanged.
            Dim Fields As Object = args(1)
            Dim adStatus As EventStatusEnum = CType(args(2), EventStatusEnum)
            Dim pRecordset As Recordset = CType(args(3), Recordset)

            If index < 0 Then
                CType(handler, VB6WillChangeFieldEventHandler).Invoke( _
                    cFields, _
                    Fields, _
                    adStatus, _
                    pRecordset _
                )
            Else
                CType(handler, ArrayEventHandler).Invoke( _
                    index, _
                    cFields, _
                    Fields, _
                    adStatus, _
                    pRecordset _
                )
            End If

            ' Only adStatus goes back into the array, so slot 1 still holds the Fields value it
            ' started with.
            args(2) = adStatus
        End Sub

        Public Sub EventHandler( _
            ByVal cFields As Integer, _
            ByRef Fields As Object, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            ' Fields stays in slot 1 and adStatus in slot 2, matching the reads in Dispatch and
            ' the read-backs below.
            Dim args() As Object = New Object() { _
                cFields, _
                Fields, _
                adStatus, _
                pRecordset _
            }

            Interceptor.DispatchEvent(args)

            Fields = args(1)
            adStatus = CType(args(2), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' This shared form mirrors EventHandler. It uses the same slots, with Fields at 1 and
        ''' adStatus at 2, and dispatches through VB6Utils.
        ''' </summary>
        Public Shared Sub Raise( _
            ByVal sender As IVB6Component, _
            ByVal eventName As String, _
            ByVal cFields As Integer, _
            ByRef Fields As Object, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            Dim args() As Object = New Object() { _
                cFields, _
                Fields, _
                adStatus, _
                pRecordset _
            }

            VB6Utils.DispatchEvent(sender, eventName, args)

            Fields = args(1)
            adStatus = CType(args(2), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' The handler receives the index first and then the four event values in slot order.
        ''' </summary>
        Public Delegate Sub ArrayEventHandler _
        ( _
            ByRef index As Short, _
            ByVal cFields As Integer, _
            ByRef Fields As Object, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
    End Class

    ''' <summary>
    ''' The array has four slots: 0 adReason, 1 cRecords, 2 adStatus, 3 pRecordset. Only adStatus is
    ''' ByRef, so only slot 2 round-trips.
    ''' </summary>
    Public Class VB6WillChangeRecordEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' Negative index calls VB6WillChangeRecordEventHandler, and zero or above calls
        ''' ArrayEventHandler with the index passed first.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            Dim adReason As EventReasonEnum = CType(args(0), EventReasonEnum)
            Dim cRecords As Integer = CType(args(1), Integer)
            Dim adStatus As EventStatusEnum = CType(args(2), EventStatusEnum)
            Dim pRecordset As Recordset = CType(args(3), Recordset)

            If index < 0 Then
                CType(handler, VB6WillChangeRecordEventHandler).Invoke( _
                    adReason, _
                    cRecords, _
                    adStatus, _
                    pRecordset _
                )
            Else
                CType(handler, ArrayEventHandler).Invoke( _
                    index, _
                    adReason, _
                    cRecords, _
                    adStatus, _
                    pRecordset _
                )
            End If

            ' Storing adStatus back is what lets a handler's status change reach the EventHandler
            ' or Raise that built the array.
            args(2) = adStatus
        End Sub

        Public Sub EventHandler( _
            ByVal adReason As EventReasonEnum, _
            ByVal cRecords As Integer, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            Dim args() As Object = New Object() { _
                adReason, _
                cRecords, _
                adStatus, _
                pRecordset _
            }

            ' After this call, only slot 2 is read back into adStatus.
            Interceptor.DispatchEvent(args)

            adStatus = CType(args(2), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' This uses the same layout as EventHandler but dispatches through VB6Utils with an
        ''' explicit sender and event name.
        ''' </summary>
        Public Shared Sub Raise( _
            ByVal sender As IVB6Component, _
            ByVal eventName As String, _
            ByVal adReason As EventReasonEnum, _
            ByVal cRecords As Integer, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            Dim args() As Object = New Object() { _
                adReason, _
                cRecords, _
                adStatus, _
                pRecordset _
            }

            VB6Utils.DispatchEvent(sender, eventName, args)

            adStatus = CType(args(2), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' The handler receives the index first and then the four event values in slot order.
        ''' </summary>
        Public Delegate Sub ArrayEventHandler _
        ( _
            ByRef index As Short, _
            ByVal adReason As EventReasonEnum, _
            ByVal cRecords As Integer, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
    End Class

    ''' <summary>
    ''' The array has three slots: 0 adReason, 1 adStatus, 2 pRecordset. This is the smallest layout
    ''' here, with adStatus at index 1.
    ''' </summary>
    Public Class VB6WillChangeRecordsetEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' Negative index calls VB6WillChangeRecordsetEventHandler, and zero or above calls
        ''' ArrayEventHandler with the index passed first.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            Dim adReason As EventReasonEnum = CType(args(0), EventReasonEnum)
            Dim adStatus As EventStatusEnum = CType(args(1), EventStatusEnum)
            Dim pRecordset As Recordset = CType(args(2), Recordset)

            If index < 0 Then
                CType(handler, VB6WillChangeRecordsetEventHandler).Invoke( _
                    adReason, _
                    adStatus, _
                    pRecordset _
                )
            Else
                CType(handler, ArrayEventHandler).Invoke( _
                    index, _
                    adReason, _
                    adStatus, _
                    pRecordset _
                )
            End If

            ' Slot 1 is the only value written back, matching the single ByRef parameter.
            args(1) = adStatus
        End Sub

        Public Sub EventHandler( _
            ByVal adReason As EventReasonEnum, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            ' adStatus must sit at index 1, because both Dispatch and the read-back below use that
            ' position.
            Dim args() As Object = New Object() { _
                adReason, _
                adStatus, _
                pRecordset _
            }

            Interceptor.DispatchEvent(args)

            adStatus = CType(args(1), EventStatusEnum)
        End Sub

        Public Shared Sub Raise( _
            ByVal sender As IVB6Component, _
            ByVal eventName As String, _
            ByVal adReason As EventReasonEnum, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
            ' This uses the same three-slot layout as EventHandler. The read-back of slot 1 waits
            ' until VB6Utils.DispatchEvent returns.
            Dim args() As Object = New Object() { _
                adReason, _
                adStatus, _
                pRecordset _
            }

            VB6Utils.DispatchEvent(sender, eventName, args)

            adStatus = CType(args(1), EventStatusEnum)
        End Sub

        ''' <summary>
        ''' The handler receives the index first and then the three event values in slot order.
        ''' </summary>
        Public Delegate Sub ArrayEventHandler _
        ( _
            ByRef index As Short, _
            ByVal adReason As EventReasonEnum, _
            ByRef adStatus As EventStatusEnum, _
            ByVal pRecordset As Recordset _
        )
    End Class

End Namespace
