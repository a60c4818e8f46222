' Declares delegate types, each fixing one event signature, that VB6-style events elsewhere in the
' library use. Many events can share one delegate, as with the parameterless VB6EventHandler. A
' ByRef parameter lets a handler hand a value back to the code raising the event, such as setting
' Cancel to True or changing KeyAscii. The raiser sees that change only if it reads the variable
' it passed once the call returns. None of these types hold state or call one another.
Namespace Events
''' <summary>
''' Only Description and fCancelDisplay are ByRef, so a handler can replace the message text and set
''' the flag; changes to the other error details stay inside the handler.
''' </summary>
Public Delegate Sub VB6AdoDataErrorEventHandler(ErrorNumber As Integer, ByRef Description As String, Scode As Integer, Source As String, HelpFile As String, HelpContext As Integer, ByRef fCancelDisplay As Boolean)
''' <summary>
''' Here cancel is a ByRef Short, unlike the Boolean in VB6CancelEventHandler, so one handler method
''' cannot serve both delegates.
''' </summary>
Public Delegate Sub VB6AfterLabelEditEventHandler(ByRef cancel As Short, ByRef newString As String)
Public Delegate Sub VB6AsyncPropertyEventHandler(ByRef prop As VB6AsyncProperty)
''' <summary>
''' Every argument except pDisp and Cancel is a ByRef Object, so values arrive late-bound and the
''' handler must convert them itself.
''' </summary>
Public Delegate Sub VB6BeforeNavigate2EventHandler(pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object, ByRef Cancel As Boolean)
Public Delegate Sub VB6BooleanEventHandler(value As Boolean)
''' <summary>
''' The ByRef delegates differ from VB6IntegerEventHandler, VB6ShortEventHandler and
''' VB6StringEventHandler only in passing mode; use them only where the handler's new value must
''' reach the raiser.
''' </summary>
Public Delegate Sub VB6ByrefIntegerEventHandler(ByRef value As Integer)
Public Delegate Sub VB6ByrefShortEventHandler(ByRef value As Short)
Public Delegate Sub VB6ByrefStringEventHandler(ByRef value As String)
''' <summary>
''' Only callbackDate is ByRef, so the handler's answer travels back through it; keyCode and shift
''' are ByVal here, unlike in VB6KeyEventHandler.
''' </summary>
Public Delegate Sub VB6CallbackKeyDownEventHandler(keyCode As Short, shift As Short, callbackField As String, ByRef callbackDate As Date)
Public Delegate Sub VB6CancelEventHandler(ByRef cancel As Boolean)
Public Delegate Sub VB6ClientToHostWindowEventHandler(ByRef CX As Integer, ByRef CY As Integer)
Public Delegate Sub VB6CommandStateChangeEventHandler(Command As Integer, Enable As Boolean)
Public Delegate Sub VB6ConfigChangedEventHandler(oldConfigNum As Integer, newConfigNum As Integer)
Public Delegate Sub VB6DTPickerFormatEventHandler(callbackField As String, ByRef formattedString As String)
Public Delegate Sub VB6DataEventHandler(ByRef dataErr As Short, ByRef response As Short)
Public Delegate Sub VB6DateClickEventHandler(dateClicked As Date)
Public Delegate Sub VB6DeviceCancelEventHandler(deviceType As Integer, deviceID As Integer, deviceName As String, deviceData As Integer, ByRef cancel As Boolean)
Public Delegate Sub VB6DeviceEventHandler(deviceType As Integer, deviceID As Integer, deviceName As String, deviceData As Integer)
Public Delegate Sub VB6DeviceOtherEventHandler(deviceType As Integer, eventName As String, dataPointer As Integer)
Public Delegate Sub VB6DocumentCompleteEventHandler(pDisp As Object, ByRef URL As Object)
''' <summary>
''' Source is ByRef, so a handler that assigns a different control to it also changes the raiser's
''' variable.
''' </summary>
Public Delegate Sub VB6DragDropEventHandler(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
Public Delegate Sub VB6DragOverEventHandler(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single, ByRef state As Short)
''' <summary>
''' adStatus is ByRef, so a handler can change the ADODB status the raiser continues with; the same
''' holds for the other recordset delegates below.
''' </summary>
Public Delegate Sub VB6EndOfRecordsetEventHandler(ByRef fMoreData As Boolean, ByRef adStatus As ADODB.EventStatusEnum, pRecordset As ADODB.Recordset)
''' <summary>
''' Shared by every event that carries no arguments.
''' </summary>
Public Delegate Sub VB6EventHandler()
Public Delegate Sub VB6FieldChangeCompleteEventHandler(cFields As Integer, ByRef Fields As Object, pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, pRecordset As ADODB.Recordset)
Public Delegate Sub VB6FileDownloadEventHandler(ActiveDocument As Boolean, ByRef Cancel As Boolean)
Public Delegate Sub VB6FormatSizeEventHandler(callbackField As String, ByRef size As Short)
Public Delegate Sub VB6GetDataMemberEventHandler(ByRef dataMember As String, ByRef data As Object)
''' <summary>
''' state is a ByRef array, so a handler can set its elements or assign a whole new array, whose
''' length the raiser then sees instead.
''' </summary>
Public Delegate Sub VB6GetDayBoldEventHandler(startDate As Date, count As Short, ByRef state As Boolean())
Public Delegate Sub VB6HitTestEventHandler(ByRef x As Single, ByRef y As Single, ByRef hitResult As Short)
Public Delegate Sub VB6IntegerEventHandler(value As Integer)
Public Delegate Sub VB6KeyEventHandler(ByRef keyCode As Short, ByRef shift As Short)
Public Delegate Sub VB6KeyPressEventHandler(ByRef KeyAscii As Short)
Public Delegate Sub VB6LinkExecuteEventHandler(ByRef cmd As String, ByRef cancel As Short)
''' <summary>
''' All four arguments are ByRef, so a handler that changes X or Y alters the raiser's coordinates,
''' not a copy.
''' </summary>
Public Delegate Sub VB6MouseEventHandler(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
Public Delegate Sub VB6NavigateErrorEventHandler(pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)
Public Delegate Sub VB6NewWindow2EventHandler(ByRef ppDisp As Object, ByRef Cancel As Boolean)
Public Delegate Sub VB6OLECompleteDragEventHandler(ByRef effect As Integer)
''' <summary>
''' Data, Effect and the mouse arguments are all ByRef; a handler that sets Effect passes the chosen
''' effect back to the raiser.
''' </summary>
Public Delegate Sub VB6OLEDragDropEventHandler(ByRef Data As VB6DataObject, ByRef Effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
Public Delegate Sub VB6OLEDragOverEventHandler(ByRef Data As VB6DataObject, ByRef Effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single, ByRef state As Short)
Public Delegate Sub VB6OLEGiveFeedbackEventHandler(ByRef Effect As Integer, ByRef DefaultCursors As Boolean)
Public Delegate Sub VB6OLESetDataEventHandler(ByRef Data As VB6DataObject, ByRef DataFormat As Short)
Public Delegate Sub VB6OLEStartDragEventHandler(ByRef Data As VB6DataObject, ByRef AllowedEffects As Integer)
Public Delegate Sub VB6ProgressChangeEventHandler(Progress As Integer, ProgressMax As Integer)
''' <summary>
''' Both values are ByRef Short, so setting cancel to a nonzero number reaches the raiser as that
''' exact number.
''' </summary>
Public Delegate Sub VB6QueryUnloadEventHandler(ByRef cancel As Short, ByRef unloadMode As Short)
Public Delegate Sub VB6RecordChangeCompleteEventHandler(adReason As ADODB.EventReasonEnum, cRecords As Integer, pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, pRecordset As ADODB.Recordset)
Public Delegate Sub VB6RecordsetChangeCompleteEventHandler(adReason As ADODB.EventReasonEnum, pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, pRecordset As ADODB.Recordset)
''' <summary>
''' Same parameter types and order as VB6AdoDataErrorEventHandler, yet the two are distinct delegate
''' types: one method fits both through AddressOf, but an instance of one cannot be assigned to a
''' variable of the other.
''' </summary>
Public Delegate Sub VB6RemoteDataErrorEventHandler(Number As Integer, ByRef Description As String, Scode As Integer, Source As String, HelpFile As String, HelpContext As Integer, ByRef CancelDisplay As Boolean)
Public Delegate Sub VB6SelChangeEventHandler(startDate As Date, endDate As Date, ByRef cancel As Boolean)
Public Delegate Sub VB6SettingChangedEventHandler(item As Short)
Public Delegate Sub VB6ShortEventHandler(value As Short)
Public Delegate Sub VB6StringEventHandler(name As String)
''' <summary>
''' nPage and fDone are ByRef Object, so the handler gets late-bound values and may replace them.
''' </summary>
Public Delegate Sub VB6UpdatePageStatusEventHandler(pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)
Public Delegate Sub VB6ValidationErrorEventHandler(ByRef invalidText As String, ByRef startPosition As Short)
Public Delegate Sub VB6WebBrowserObjectEventHandler(pDisp As Object)
Public Delegate Sub VB6WillChangeFieldEventHandler(cFields As Integer, ByRef Fields As Object, ByRef adStatus As ADODB.EventStatusEnum, pRecordset As ADODB.Recordset)
Public Delegate Sub VB6WillChangeRecordEventHandler(adReason As ADODB.EventReasonEnum, cRecords As Integer, ByRef adStatus As ADODB.EventStatusEnum, pRecordset As ADODB.Recordset)
Public Delegate Sub VB6WillChangeRecordsetEventHandler(adReason As ADODB.EventReasonEnum, ByRef adStatus As ADODB.EventStatusEnum, pRecordset As ADODB.Recordset)
''' <summary>
''' Cancel is the only ByRef value; IsChildWindow is read-only input.
''' </summary>
Public Delegate Sub VB6WindowClosingEventHandler(IsChildWindow As Boolean, ByRef Cancel As Boolean)
End Namespace
