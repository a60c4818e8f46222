' Provides a fixed catalog of warning and notice texts, one Public Const String per situation. The
' texts report problems met while converting Visual Basic 6 projects, or they describe how
' replacement members behave. The class has no fields, methods or other state, so callers read
' each text through the class name. A Const value is a compile-time constant, so the compiler
' copies the text into every assembly that references it, and an edited text reaches a caller only
' after that caller is rebuilt. Texts that contain {0} or {1} follow .NET composite format syntax
' and must be filled in by String.Format or a similar call, or the braces show up literally.
Imports System.Drawing

''' <summary>
''' Names of the form Owner_Member, such as App_Title or ToolBar_Style, tie a text to one member of
''' a particular replacement object. Shorter names cover conversion steps, and VB6 statements,
''' functions or members shared by many controls. Visual Basic identifiers ignore case, so a new
''' constant must differ from every existing name even when case is ignored, or the class stops
''' compiling. The order of declarations has no effect on any value.
''' </summary>
Public Class VB6WarningMessages
    ''' <summary>
    ''' The three ByrefArgument texts differ only in the block they name, and each takes the
    ''' argument name as {0}. For example, formatting with "idx" gives "Argument 'idx' was passed by
    ''' reference in Property Get".
    ''' </summary>
    Public Const ByrefArgumentInPropertyGet As String = "Argument '{0}' was passed by reference in Property Get"
    Public Const ByrefArgumentInPropertyLet As String = "Argument '{0}' was passed by reference in Property Let"
    Public Const ByrefArgumentInPropertySet As String = "Argument '{0}' was passed by reference in Property Set"
    ''' <summary>
    ''' Takes no arguments. When the Let and Set blocks declare different scopes, the merged
    ''' property gets the wider one, so a Private Let paired with a Public Set is reported as having
    ''' become Public.
    ''' </summary>
    Public Const DifferentScopeInPropertyLetSet As String = "Property Let and Property Set blocks had different scope. Broader scope assumed."
    ''' <summary>
    ''' {0} is the argument name kept in the merged property and {1} is the name it had in the Set
    ''' block. Passing them in the other order would turn the sentence around.
    ''' </summary>
    Public Const ArgumentWithDifferentNameInPropertySet As String = "Argument '{0}' was originally named '{1}' in Property Set block."
    Public Const DefaultPropertyWithZeroArguments As String = "Default properties with zero arguments aren't supported."
    ''' <summary>
    ''' Says AddressOf may be passed only to Declare methods. The hint in parentheses points to
    ''' overriding WndProc, the same technique WindowSubclasser uses when it derives from
    ''' NativeWindow.
    ''' </summary>
    Public Const AddressOfUsedInStandardMethod As String = "AddressOf keyword can't be used in calls to standard (non-Declare) methods. (Notice that can subclass a window by overriding its WndProc protected method.)"
    ''' <summary>
    ''' {0} is the label that is the target of the jump. The text asks for the single-line If to be
    ''' expanded into a block so the label sits directly after the Goto or Gosub.
    ''' </summary>
    Public Const GosubInsideSingleLineIf As String = "Convert next statement into a multilined If...EndIf block, and ensure that label {0} immediately follows the Goto/Gosub statement."
    ''' <summary>
    ''' {0} is the name of the default form instance that was rewritten as Me.
    ''' DefaultDataEnvironmentReferenceInSameClass reports the same rewrite for DataEnvironment
    ''' instances.
    ''' </summary>
    Public Const DefaultFormReferenceInSameForm As String = "Reference to default form instance {0} was converted to Me keyword."
    ''' <summary>
    ''' {0} is the variable name. The size must be a numeric literal or a constant with a numeric
    ''' value, because expressions such as a constant plus one are not accepted.
    ''' </summary>
    Public Const UnknownFixedLengthStringSize As String = "Unknown size for fixed-length string '{0}' variable: change variable declaration to use a numeric value or a constant that has a numeric value (no math operations allowed)."
    ''' <summary>
    ''' {0} is the variable whose WithEvents clause was removed. The reason given is that Font
    ''' objects raise no events, so there is nothing for the clause to bind to.
    ''' </summary>
    Public Const SuppressWithEventsWithFonts As String = "The WithEvents clause has been dropped for '{0}' variable, because .NET Font objects don't expose any event"
    Public Const FontChangedEventHandlerNotInvoked As String = "Handler for FontChanged event isn't invoked"
    ''' <summary>
    ''' Attached where a For Each walks a multidimensional array through TransposeArray. The call
    ''' can be deleted only when the order in which elements are visited does not matter to the loop
    ''' body.
    ''' </summary>
    Public Const ForEachOnMultidimArray As String = "Delete the call to TransposeArray method if process order in next For Each loop isn't significant"
    ''' <summary>
    ''' By this text, assigning 300 or 400 clears Bold, and assigning 700 or 800 sets it.
    ''' </summary>
    Public Const SetFontWeight As String = "The Font.Weight property isn't supported. This method affects sets Bold property to False if value is 400 or lower, or sets the Bold property to True if value is 700 or higher."
    ''' <summary>
    ''' A read gives back only 400 or 700, so after a weight of 800 is assigned, the value read back
    ''' is 700.
    ''' </summary>
    Public Const GetFontWeight As String = "The Font.Weight property isn't supported. This method always returns 400 for regular fonts or 700 for bold fonts."
    ''' <summary>
    ''' {0} is the Declare name and {1} is the method that now replaces its calls. Both must be
    ''' supplied, in that order.
    ''' </summary>
    Public Const AliasedDeclare As String = "References to the '{0}' Declare have been replaced by calls to the {1} method. Check that this Declare is useless and then delete it."
    ''' <summary>
    ''' Explains why IDisposable locals get no Try-Finally cleanup when the method contains an On
    ''' Error statement.
    ''' </summary>
    Public Const UnableToAutoDispose As String = "The On Error statement prevents from generating Try-Finally block that clears IDisposable local variables. "
    ''' <summary>
    ''' {0} is the name of the argument passed with an explicit ByVal. The text suggests adding a
    ''' Declare overload so that both ways of passing can be written.
    ''' </summary>
    Public Const ByValForByrefArgument As String = "The ByVal keyword was used to pass the '{0}' argument. Consider creating an overload of the Declare statement."
    ''' <summary>
    ''' Applies to GoSub and On GoSub inside For and For Each loops. It offers two ways out: move
    ''' the target code into a method, or rewrite the loop as Do While.
    ''' </summary>
    Public Const GosubInsideFor As String = "GoSub/On Gosub statements inside For and For Each loops aren't supported. Convert target code into a method or convert the loop into a Do While block"
    ''' <summary>
    ''' {0} is the name of a property that could not be read. The text tells the user to run an
    ''' add-in from inside the VB6 environment to get it.
    ''' </summary>
    Public Const UnsupportedProperty As String = "Unable to read the {0} property. Please run the VB Migration Partner Project Dumper add-in from inside Visual Basic 6"
    Public Const IgnoredIfBlock As String = "Code in current #If ,#ElseIf, or #Else block hasn't been upgraded."
    ''' <summary>
    ''' Works like DefaultFormReferenceInSameForm, with {0} naming the DataEnvironment instance
    ''' replaced by Me.
    ''' </summary>
    Public Const DefaultDataEnvironmentReferenceInSameClass As String = "Reference to default DataEnvironment instance {0} was converted to Me keyword."
    ''' <summary>
    ''' {0} is a field that became a property because an interface member it must implement is a
    ''' property.
    ''' </summary>
    Public Const VariableTransformedIntoProperty As String = "The '{0}' variable has been transformed into a property because it must implement an interface member."
    ''' <summary>
    ''' {0} appears twice, so one argument fills both spots. For example,
    ''' String.Format(AliasedPropertyAdded, "Value", "IData") gives "The 'Value_Aliased' property
    ''' was added because the original property doesn't match the 'IData.Value' interface member's
    ''' signature."
    ''' </summary>
    Public Const AliasedPropertyAdded As String = "The '{0}_Aliased' property was added because the original property doesn't match the '{1}.{0}' interface member's signature."
    ''' <summary>
    ''' {0} appears three times and {1} once. Formatting with "Value" and "IData" names the property
    ''' Value, the member IData.Value, and asks for a private property called Value.
    ''' </summary>
    Public Const AliasedPropertyRequired As String = "The '{0}' property doesn't match the '{1}.{0}' interface member's signature. Please add a ReadOnly or WriteOnly private Property {0} that implements the interface member correctly-"
    ''' <summary>
    ''' {0} is the name of the binary property whose data could not be extracted.
    ''' </summary>
    Public Const UnableToExtractBinaryProperty As String = "Unable to extract {0} binary property"
    Public Const GoSubKeyword As String = "GoSub, On GoTo, and On GoSub keywords produce unmaintainable code. Please edit the original VB6 code to get rid of this keyword."
    Public Const AddinsNotSupported As String = "Visual Basic 6 add-ins can't be converted, because the VBIDE object model isn't supported by Visual Basic 2005"
    ''' <summary>
    ''' {0} is the control type name. The text states that the control was replaced by a placeholder
    ''' variable so the converted code still compiles.
    ''' </summary>
    Public Const UnsupportedControl As String = "Controls of type {0} aren't supported. This control was replaced by a dummy variable to make the VB2005 compiler happy"
    Public Const UnsupportedPropertyPage As String = "PropertyPage items are converted to UserControls"
    Public Const UnsupportedUserDocument As String = "UserDocument items are converted to UserControls"
    ''' <summary>
    ''' Takes two arguments: {0} is the designer name and {1} is the file it came from.
    ''' </summary>
    Public Const UnsupportedDesigner As String = "Designer '{0}' can't be converted (file {1})"
    ''' <summary>
    ''' {0} receives the text of the conditional-compilation expression that could not be evaluated.
    ''' </summary>
    Public Const UnsupportedCompileTimeExpression As String = "Unsupported compile-time expression: {0}"
    Public Const CommentedAsInvalid As String = "Next statement was commented out because it would be invalid in VB2005"
    ''' <summary>
    ''' Takes no arguments. It applies when two Declare overloads differ only in ByRef or ByVal,
    ''' which is not enough to tell overloads apart, so one must be renamed together with its call
    ''' sites.
    ''' </summary>
    Public Const WrongDeclareOverloads As String = "Two (or more) Declare overloads differ only by ByRef/ByVal keywords. Please rename one of them and fix occurrences in code as well."
    Public Const UnableToTranslateCurrentStatement As String = "Unable to translate next statement. Please fix this code manually."
    Public Const AssignmentToDefaultFormInstance As String = "VB2005 doesn't support assigning new objects to default form instances. Assigning Nothing causes a new instance to be created and has the same effect."
    ''' <summary>
    ''' {0} is the symbol whose default member could not be read. The text names the
    ''' GetDefaultMember6 helper as the alternative.
    ''' </summary>
    Public Const MissingGetDefaultMember As String = "Unable to read default member of symbol '{0}'. Consider using the GetDefaultMember6 helper method."
    ''' <summary>
    ''' This is the write-side counterpart of MissingGetDefaultMember, with {0} the symbol and
    ''' SetDefaultMember6 as the suggested helper.
    ''' </summary>
    Public Const MissingSetDefaultMember As String = "Unable to assign default member of symbol '{0}'. Consider using the SetDefaultMember6 helper method."
    Public Const DeclareForVisualBasicRuntime As String = "Declare statements used to access the Visual Basic runtime aren't supported."
    ''' <summary>
    ''' Marks a member that nothing references at all.
    ''' </summary>
    Public Const UnusedMember As String = "The '{0}' member isn't used anywhere in current application."
    ''' <summary>
    ''' Differs from UnusedMember in that the member does have references, but only from members
    ''' that are themselves unused. If A is called only by B and B is never called, B gets
    ''' UnusedMember and A gets this text.
    ''' </summary>
    Public Const UnusedMemberRecursive As String = "The '{0}' member is referenced only by members that haven't found to be used in the current project/solution."
    Public Const UnreachableCode As String = "Unreachable code detected"
    ''' <summary>
    ''' {0} is the unmanaged method name. {1} takes the whole list of .NET replacements as one
    ''' string, so any separators must already be part of that argument.
    ''' </summary>
    Public Const ReplaceableDeclare As String = "You can replace calls to the '{0}' unamanged method with the following .NET member(s): {1}"
    ''' <summary>
    ''' {0} is the method judged useless. The text asks for deletion in the VB6 source followed by a
    ''' fresh migration, rather than an edit to the converted output.
    ''' </summary>
    Public Const UnnecessaryTerminateMethod As String = "This '{0}' method appears to be useless. Please delete it in the original project and restart migration."
    ''' <summary>
    ''' {0} is a parameter that the method never assigns and never passes to a method that could
    ''' change it, which makes ByVal a possible declaration.
    ''' </summary>
    Public Const UnassignedParameter As String = "The '{0}' parameter is neither assigned in current method nor is passed to methods that modify it. Consider changing its declaration using the ByVal keyword."
    ''' <summary>
    ''' The doubled quotes in the literal each produce one quote character, so the message shows
    ''' "As" in quotes. {0} is the symbol name.
    ''' </summary>
    Public Const MissingAs As String = "The '{0}' symbol was defined without an explicit ""As"" clause."
    ''' <summary>
    ''' {0} is a type library referenced by the VB6 project but never used by its code.
    ''' </summary>
    Public Const UnreferencedTypeLib As String = "The '{0}' type library is never used in current project. Consider deleting it from VB6 project references."
    ''' <summary>
    ''' From here the texts describe replacement members, most with a 6 suffix. They tell the user
    ''' how the replacement differs from the VB6 original, rather than reporting a conversion step.
    ''' </summary>
    Public Const SavePicture As String = "The SavePicture method isn't fully supported. The SavePicture6 replacement method always saves the image in BMP format."
    Public Const LoadPicture As String = "The LoadPicture method isn't fully supported. The LoadPicture6 replacement throws an exception if any argument other the FileName is provided."
    ''' <summary>
    ''' The &lt;NNN&gt; and &lt;TYPE&gt; parts, here and in LoadResPicture, are literal text for the
    ''' reader. They contain no braces, so String.Format would leave them as they are.
    ''' </summary>
    Public Const LoadResString As String = "If possible, replace the call to LoadResString method with a reference to a My.Resources.str<NNN> member, where NNN is the resource ID"
    ''' <summary>
    ''' Doubled quotes become single quote characters around bmp, cur and ico in the displayed
    ''' message.
    ''' </summary>
    Public Const LoadResPicture As String = "If possible, replace the call to LoadResPicture method with a reference to a My.Resources.<TYPE><NNN> member, where TYPE can be ""bmp"", ""cur"", or ""ico"" and NNN is the resource ID."
    Public Const LoadResData As String = "If possible, replace the call to LoadResData method with a reference to a My.Resources member."
    ''' <summary>
    ''' States that IMEStatus6 always returns 0, and points to DefaultImeMode and the ImeMode
    ''' enumeration as the managed counterparts.
    ''' </summary>
    Public Const IMEStatus As String = "The IMEStatus function isn't supported. The IMEStatus6 replacement method always returns 0. In VB2005, this functionality is replaced by the DefaultImeMode property of most controls and by the ImeMode enumeration, both in the System.Windows.Forms namespace."
    ''' <summary>
    ''' This text and those that follow cover the byte-oriented string functions. Each describes its
    ''' 6 replacement as the character function with byte-based counts or values.
    ''' </summary>
    Public Const AscB As String = "The AscB function isn't supported. The AscB6 replacement method behaves like Asc, except it returns a Byte value."
    Public Const ChrB As String = "The ChrB function isn't supported. The ChrB6 replacement method behaves like Chr, except it takes a Byte value. In VB2005, encoding and decoding functions in the System.Text namespace replace this functionality."
    Public Const InstrB As String = "The InstrB function isn't supported. The InstrB6 replacement method behaves like Instr, except it returns offset in bytes."
    Public Const LeftB As String = "The LeftB function isn't supported. The LeftB6 replacement method behaves like Left, except it takes the length in bytes instead of characters."
    ''' <summary>
    ''' By this text, LenB6 on a three-character string reports 6. For Structure arguments it defers
    ''' to Marshal.SizeOf, so its result depends on the structure's marshalled layout.
    ''' </summary>
    Public Const LenB As String = "The LenB function isn't supported. The LenB6 replacement method returns twice the number of the characters (if used with string arguments) or delegates to the System.Runtime.InteropServices.Marshal.SizeOf method (if used with Structure arguments)."
    Public Const MidB As String = "The MidB function isn't supported. The MidB6 replacement method behaves like Mid, except it takes the start argument in bytes instead of characters."
    Public Const RightB As String = "The RightB function isn't supported. The RightB6 replacement method behaves like Right, except it takes the length in bytes instead of characters."
    Public Const InputB As String = "The InputB function isn't supported. The InputB6 replacement method behave like InputString, except it takes the length in bytes instead of characters."
    ''' <summary>
    ''' VarPtr, StrPtr and ObjPtr share one pattern: the replacement always throws, so any code path
    ''' that reaches it fails at run time.
    ''' </summary>
    Public Const VarPtr As String = "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception."
    Public Const StrPtr As String = "The StrPtr function isn't supported. The StrPtr6 replacement method always throws an exception."
    Public Const ObjPtr As String = "The ObjPtr function isn't supported. The ObjPtr6 replacement method always throws an exception."
    ''' <summary>
    ''' Warns that the structure form of LSet is carried out by a replacement method that may crash
    ''' the application.
    ''' </summary>
    Public Const LSet_Structures As String = "The LSet keyword isn't supported for structures. This replacement method attempts to perform the copy but might crash the application."
    ''' <summary>
    ''' Cursor resources have to be turned into a bitmap or icon before the code can be edited by
    ''' hand. Icon resources, covered by the next text, may only need Icon.ToBitmap.
    ''' </summary>
    Public Const CursorsNotSupported As String = "Cursor resources aren't supported. Convert the resource to a bitmap or icon, then manually edit this code."
    Public Const IconsNeedConversion As String = "Icon resources might need to be converted to bitmaps, by invoking the Icon.ToBitmap method."
    ''' <summary>
    ''' The replacement reports 0, named vbCalGreg in the text. Writing 0 is accepted, while writing
    ''' any non-zero value throws.
    ''' </summary>
    Public Const Calendar As String = "The Calendar property isn't supported. The Calendar6 replacement property always returns 0 (vbCalGreg). Assigning a non-zero value to this property throws an exception."
    ''' <summary>
    ''' Drag-related texts share one rule: a non-Nothing icon or a non-zero mode throws, so only the
    ''' default values survive assignment.
    ''' </summary>
    Public Const DragIcon As String = "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception."
    Public Const DragMode As String = "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."
    Public Const Drag As String = "The Drag method isn't supported. Invoking this method throws an exception."
    Public Const DragDrop As String = "DragDrop event isn't supported."
    Public Const DragOver As String = "DragOver event isn't supported."
    ''' <summary>
    ''' The Link texts cover DDE members. Properties reject any value other than empty or zero,
    ''' methods always throw, and events are reported as unsupported.
    ''' </summary>
    Public Const LinkItem As String = "The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception"
    Public Const LinkTimeout As String = "The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception"
    ''' <summary>
    ''' This is the text for the LinkExecute method. The event of the same VB6 name uses
    ''' LinkExecuteEvent, because case-insensitive names in one class cannot repeat.
    ''' </summary>
    Public Const LinkExecute As String = "The LinkExecute method isn't supported. Invoking this method throws an exception."
    Public Const LinkPoke As String = "The LinkPoke method isn't supported. Invoking this method throws an exception."
    Public Const LinkRequest As String = "The LinkRequest method isn't supported. Invoking this method throws an exception."
    Public Const LinkSend As String = "The LinkSend method isn't supported. Invoking this method throws an exception."
    Public Const LinkMode As String = "The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception"
    Public Const LinkTopic As String = "The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception"
    Public Const LinkClose As String = "The LinkClose event isn't supported."
    Public Const LinkError As String = "The LinkError event isn't supported."
    Public Const LinkNotify As String = "The LinkNotify event isn't supported."
    Public Const LinkOpen As String = "The LinkOpen event isn't supported."
    ''' <summary>
    ''' The Event suffix keeps this name apart from the LinkExecute constant, which already holds
    ''' the method text.
    ''' </summary>
    Public Const LinkExecuteEvent As String = "The LinkExecute event isn't supported"
    Public Const HasDC As String = "The HasDC property isn't supported and always returns False."
    ''' <summary>
    ''' This is a usage rule rather than a limitation: every handle read from hDC must later be
    ''' passed to ReleaseHdc.
    ''' </summary>
    Public Const hDC As String = "The hDC property requires that the ReleaseHdc method be invoked when the hDC handle isn't used any longer."
    ''' <summary>
    ''' Inside this class, the name Image now refers to this constant and hides the
    ''' System.Drawing.Image type brought in by the Imports line. Code in the class that needs the
    ''' type must write System.Drawing.Image in full.
    ''' </summary>
    Public Const Image As String = "The Image property isn't  supported."
    Public Const FontTransparent As String = "FontTransparent property isn't supported. Assigning False to this property throws an exception."
    Public Const Palette As String = "The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception."
    Public Const PaletteMode As String = "The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception."
    ''' <summary>
    ''' Here the rejected value is zero. Writing zero to Appearance throws.
    ''' </summary>
    Public Const Appearance As String = "The Appearance property isn't supported. Assignigning a zero value throws an exception."
    Public Const ClipControls As String = "The ClipControls property isn't supported. Writing a True value to this property throws an exception."
    ''' <summary>
    ''' The brackets are needed because Object is a reserved keyword in Visual Basic. The value is
    ''' still an ordinary String constant.
    ''' </summary>
    Public Const [Object] As String = "The Object property isn't supported. This replament property returns a reference to the control itself."
    Public Const DataBindings As String = "The DataBindings property isn't supported and always returns Nothing."
    ''' <summary>
    ''' Only 1 is accepted, so assigning 1 works and assigning 13 throws. Reads always give 1.
    ''' </summary>
    Public Const DrawMode As String = "DrawMode property isn't supported and always returns 1-Blackness. Assigning any value other than 1 throws an exception."
    ''' <summary>
    ''' The only change noted for LogEvent is the event source name written to the Windows event
    ''' log.
    ''' </summary>
    Public Const App_LogEvent As String = "When using the LogEvent method to log to the Windows EventLog, the source name will be '.NET Application' instead of 'VBRuntime' as in Visual Basic 6."
    ''' <summary>
    ''' Reads return My.Info.Title and writes throw. The text offers the main form's Text property
    ''' as a way to change what Task Manager shows.
    ''' </summary>
    Public Const App_Title As String = "The Title property isn't fully supported. Reading this property returns the value of Me.Info.Title property. Assignments throws an exception. You can change the text displayed in Windows Task Manager by assigning a new value to the main form's Text property"
    Public Const App_NonModalAllowed As String = "The NonModalAllowed property isn't supported and always returns True."
    Public Const App_TaskVisible As String = "The TaskVisible property isn't supported. This replacement property always returns True. Assigning False to it throws an exception."
    Public Const App_RetainedProject As String = "The RetainedProject property isn't supported and always returns False."
    ''' <summary>
    ''' The OleRequestPending and OleServerBusy texts share one rule. They read as empty, zero or
    ''' False, and writing anything else throws.
    ''' </summary>
    Public Const App_OleRequestPendingMsgText As String = "The OleRequestPendingMsgText property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."
    Public Const App_OleRequestPendingMsgTitle As String = "The OleRequestPendingMsgTitle property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."
    Public Const App_OleRequestPendingTimeout As String = "The OleRequestPendingTimeout property isn't supported. It always returns zero. Assigning a non-zero value throws an exception."
    Public Const App_OleServerBusyMsgText As String = "The OleServerBusyMsgText property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."
    Public Const App_OleServerBusyMsgTitle As String = "The OleServerBusyMsgTitle property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."
    Public Const App_OleServerBusyRaiseError As String = "The OleServerBusyRaiseError property isn't supported. It always returns False. Assigning a True value throws an exception."
    Public Const App_OleServerBusyTimeout As String = "The OleServerBusyTimeout property isn't supported. It always returns zero. Assigning a non-zero value throws an exception"
    ''' <summary>
    ''' FontCount and Fonts count or list font families only, with no character-set variants. The
    ''' text says that switching to FontFamily.Families makes the warning go away.
    ''' </summary>
    Public Const Screen_FontCount As String = "This property returns the number of font families and doesn't include character-set versions inside families. Use the FontFamily.Families collection to suppress this warning."
    Public Const Screen_Fonts As String = "This property returns the collection of font families and doesn't include character-set versions inside families. Use the FontFamily.Families collection to suppress this warning."
    ''' <summary>
    ''' MousePointer reads through to the active form only when that form is a VB6Form, and
    ''' assignments always throw.
    ''' </summary>
    Public Const Screen_MousePointer As String = "The Screen6.MousePointer property returns the MousePointer property of the active form, but only if it's a VB6Form. Assignments to it throw an exception."
    Public Const Screen_MouseIcon As String = "The MouseIcon property always returns Nothing. Assignments to it throw an exception."
    Public Const ContextInfo_GetTransaction As String = "The GetTransaction method isn't supported and always return Nothing"
    Public Const ObjectContext_Count As String = "The Count property isn't supported and always returns zero."
    ''' <summary>
    ''' GetDirectCreatorName gives the same result as GetDirectCallerName. GetOriginalCreatorName
    ''' pairs with GetOriginalCallerName in the same way.
    ''' </summary>
    Public Const SecurityProperty_GetDirectCreatorName As String = "The GetDirectCreatorName method isn't supported and always return the same value as the GetDirectCallerName method."
    Public Const SecurityProperty_GetOriginalCreatorName As String = "The GetOriginalCreatorName method isn't supported and always return the same value as the GetOriginalCallerName method."
    ''' <summary>
    ''' Not a limitation: it points to the Construct method's argument as the direct source of the
    ''' COM+ construct string.
    ''' </summary>
    Public Const ObjectConstruct_ConstructString As String = "You can access the COM+ construct string directly from the argument passed to the Construct method."
    ''' <summary>
    ''' By this text, SafeRef returns the object it is given unchanged.
    ''' </summary>
    Public Const IMTxAS_SafeRef As String = "The SafeRef method insn't supported. This replacement method simply returns its argument."
    Public Const IMTxAS_RecycleSurrogate As String = "The RecycleSurrogate method isn't supported"
    Public Const Encoder_EncodeScriptFile As String = "The EncodeScriptFile method isn't supported and always throw an exception."
    ''' <summary>
    ''' The control texts start here, grouped by an owner prefix. Toolbar_ and ToolBar_ both occur,
    ''' which has no effect on lookup because only full names must be unique and case is ignored.
    ''' </summary>
    Public Const TreeView_CreateDragImage As String = "The CreateDrawImage method isn't supported. Invoking this method throws an exception."
    ''' <summary>
    ''' DropHighlight stores whatever is assigned and returns it on the next read, but the tree's
    ''' appearance does not change.
    ''' </summary>
    Public Const TreeView_DropHighlight As String = "The DropHighlight property retains its value between calls but otherwise has no effect on the user interface"
    Public Const ProgressBar_Negotiate As String = "The Negotiate property isn't supported. This property always returns False. Assigning a True value throws an exception"
    Public Const ProgressBar_Orientation As String = "The Orientation property isn't supported. This property always returns 0-Horizontal. Assigning a non-zero value throws an exception."
    ''' <summary>
    ''' BorderStyle accepts only 1 (FixedSingle). Reads always give 1, and any other value throws.
    ''' </summary>
    Public Const ProgressBar_BorderStyle As String = "The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception."
    ''' <summary>
    ''' DisabledImageList and HotImageList both read back the control's ImageList property and
    ''' reject assignment.
    ''' </summary>
    Public Const Toolbar_DisabledImageList As String = "The DisabledImageList property isn't supported. It always return the value of the ImageList property. Assignments throw an exception."
    Public Const ToolBar_HotImageList As String = "The HotImageList property isn't supported. It always return the value of the ImageList property. Assignments throw an exception."
    Public Const ToolBar_BorderStyle As String = "The BorderStyle property isn't supported. It always returns 0=None, assignments to it throw an exception."
    ''' <summary>
    ''' Controls returns an empty collection, so loops over it run zero times.
    ''' </summary>
    Public Const ToolBar_Controls As String = "The Controls property isn't supported. It always returns an empty collection."
    Public Const ToolBar_Change As String = "The Change event isn't supported, because toolbars can't be customized."
    Public Const ToolBar_Style As String = "The Style property isn't supported. It always returns 0=tbrStandard, assignments to it throw an exception."
    Public Const ToolBar_Customize As String = "The Customize method isn't supported. Invoking it throws an exception."
    Public Const ToolBar_SaveToolbar As String = "The RestoreToolbar method isn't supported. Invoking it throws an exception."
    Public Const ToolBar_RestoreToolbar As String = "The SaveToolbar method isn't supported. Invoking it throws an exception."
    Public Const TabStrip_MultiSelect As String = "The MultiSelect property isn't supported. It always returns False, assigning True to it throws an exception."
    Public Const TabStrip_Separators As String = "The Separators property isn't supported. It always returns True, assigning True to it throws an exception."
    Public Const TabStrip_TabMinWidth As String = "The TabMinWidth property isn't supported. It always returns 0, assigning a non-zero value to it throws an exception."
    Public Const TabStrip_TabStyle As String = "The TabStyle property isn't supported. It always returns 0-Standard, assigning a non-zero value to it throws an exception."
    ''' <summary>
    ''' Calling DeselectAll has no effect and throws nothing, unlike most unsupported methods in
    ''' this class.
    ''' </summary>
    Public Const TabStrip_DeselectAll As String = "The DeselectAll method isn't supported. Executing it has no effect whatsoever."
    Public Const TabStrip_HighLighted As String = "The HighLighted property isn't supported. It always returns False, assigning True to it throws an exception."
    Public Const Slider_SelectRange As String = "The SelectRange property isn't supported. It always returns False. Assigning a True value to it throws an exception."
    Public Const Slider_SelLength As String = "The SelLength property isn't supported. It always returns 0. Assigning a non-zero value to it throws an exception."
    Public Const Slider_SelStart As String = "The SelStart property isn't supported. It always returns 0. Assigning a non-zero value to it throws an exception."
    Public Const Slider_TextPosition As String = "The TextPosition property isn't supported. It always returns 0-AboveLeft. Assigning a non-zero value to it throws an exception."
    Public Const Slider_ClearSel As String = "The ClearSel method isn't supported. Invoking this method throws an exception."
    Public Const Menu_NegotiatePosition As String = "The NegotiatePosition property isn't supported. Assigning any non-zero value to it throws an exception"
    ''' <summary>
    ''' ColumnHeaderIcons reads back SmallImageList and rejects assignment.
    ''' </summary>
    Public Const ListView_ColumnHeaderIcons As String = "The ColumnHeaderIcons property isn't supported. It always return the value of the SmallImageList property. Assignments throw an exception."
    Public Const ListView_FlatScrollBar As String = "The FlatScrollBar property isn't supported and always returns False. Assigning True to it throws an exception"
    ''' <summary>
    ''' Only 1 (Opaque) is accepted. Assigning 0 (Transparent) throws.
    ''' </summary>
    Public Const ListView_TextBackground As String = "The TextBackground property isn't supported and always returns 1-Opaque. Assigning a 0-Transparent value to it throws an exception"
    Public Const ListView_Ghosted As String = "The Ghosted property isn't supported. It always returns False. Assigning True to it throws an exception."
    Public Const ListSubItem_ToolTipText As String = "The ToolTipText property isn't supported and always returns an empty string. Assigning a non-empty string to it throws an exception."
    ''' <summary>
    ''' Reads return the Icon of the parent VB6ListItem. Assigning Nothing or that same icon is
    ''' accepted, while any other icon throws.
    ''' </summary>
    Public Const ListSubItem_ReportIcon As String = "The ReportIcon property isn't supported. It always returns the Icon property of the parent VB6ListItem object. Assigning a different, non-Nothing value to it throws an exception."
    Public Const Label_WordWrap As String = "The WordWrap property isn't supported. This property always returns True, assigning False to it throws an exception."
    ''' <summary>
    ''' BackColor stores the value and returns it on the next read, but drawing is unaffected.
    ''' </summary>
    Public Const ImageList_BackColor As String = "The BackColor property isn't supported. Assigning it has no effect, reading it returns the last assigned value."
    ''' <summary>
    ''' Draw accepts the Style argument except for the imlSelected and imlFocus values.
    ''' </summary>
    Public Const ImageList_Draw As String = "The Draw method does not support the imlSelected and imlFocus values for the Style parameter."
    Public Const ImageList_ExtractIcon As String = "The ExtractIcon method isn't supported. Invoking this method throws an exception."
    ''' <summary>
    ''' The default member of Image and PictureBox leads to the Handle of the inner StdPicture,
    ''' which cannot be used in the converted code.
    ''' </summary>
    Public Const Picture_DefaultMember As String = "The default property of Image and PictureBox control maps to the Handle property of the inner StdPicture, which is an object that isn't supported under VB2005."
    Public Const Frame_BorderStyle As String = "The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Any attempts to assign value other than 1 throws an exception"
    ''' <summary>
    ''' AutoBuddy always reads False. The buddy control must be set at design time, because
    ''' assigning True throws.
    ''' </summary>
    Public Const UpDown_AutoBuddy As String = "The AutoBuddy property isn't supported and always returns False. You must manually set the buddy control at design time. Assigning a True value throws an exception."
    Public Const FlatScrollBar_Appearance As String = "The Appearance property isn't supported. It always returns 0-fsb3D. Assigning a non-zero value throws an exception."
    Public Const FlatScrollBar_Arrows As String = "The Arrows property isn't supported. It always returns 0-cc2Both. Assigning a non-zero value throws an exception."
    Public Const DTPicker_CallbackKeyDown As String = "The CallbackKeyDown event isn't supported."
    Public Const DTPicker_Format As String = "The FormatCallback event isn't supported."
    Public Const DTPicker_FormatSize As String = "The FormatSize event isn't supported."
    ''' <summary>
    ''' Slider_Text sits apart from the other Slider_ texts. Position has no effect, since constants
    ''' are looked up by name.
    ''' </summary>
    Public Const Slider_Text As String = "The Text property isn't suported. This replacement property always returns an empty string; assigning a non-empty string to it thows an exception."
    Public Const MaskEditBox_MaxLength As String = "The MaxLength property isn't supported. This replacement property always returns 0; assigning a non-zero value to it throws an exception."
    Public Const SSTab_ShowFocusRect As String = "The ShowFocusRect property isn't supported. This replacement property always returns True; assigning a False value throws an exception."
    ''' <summary>
    ''' Style and TabsPerRow are approximated through TabControl.SizeMode and TabControl.MultiLine,
    ''' so layouts may differ from VB6.
    ''' </summary>
    Public Const SSTab_Style As String = "The Style property isn't supported. This replacement property approximates the expected behavior by setting the TabControl.SizeMode property."
    Public Const SSTab_TabsPerRow As String = "The TabsPerRows property isn't supported. This replacement property approximates the expected behavior by setting the TabControl.MultiLine property."
    Public Const SSTab_WordWrap As String = "The WordWrap property isn't supported. This replacement property always returns False; assigning a True value throws an exception."
    ''' <summary>
    ''' Picture and TabPicture both read Nothing and reject any non-Nothing value.
    ''' </summary>
    Public Const SSTab_Picture As String = "The Picture property isn't supported. This replacement property always returns Nothing; assigning a non-Nothing value throws an exception."
    Public Const SSTab_TabPicture As String = "The TabPicture property isn't supported. This replacement property always returns Nothing; assigning a non-Nothing value throws an exception."
    ''' <summary>
    ''' TabEnabled and TabVisible both read True and reject False, so tabs cannot be disabled or
    ''' hidden through them.
    ''' </summary>
    Public Const SSTab_TabEnabled As String = "The TabEnabled property isn't supported. This replacement property always returns True; assigning a False value throws an exception."
    Public Const SSTab_TabVisible As String = "The TabVisible property isn't supported. This replacement property always returns True; assigning a False value throws an exception."
    Public Const SSTab_BackColor As String = "The BackColor and ForeColor properties aren't supported."
    Public Const RichTextBox_DisableNoScroll As String = "The DisableNoScroll property isn't supported. It always returns False, assigning True to it throw an exception."
    ''' <summary>
    ''' OLEObjects returns an empty collection typed as System.Object.
    ''' </summary>
    Public Const RichTextBox_OleObjects As String = "The OLEObjects property isn't supported and always returns an empty collection of System.Object objects."
    Public Const RichTextBox_SelPrint As String = "The SelPrint method isn't supported. Invoking this method throws an exception."
    Public Const RichTextBox_AutoVerbMenu As String = "The AutoVerb property isn't supported. This replacement property always returns False. Assigning a True value throws an exception."
    ''' <summary>
    ''' GetStandardStream returns Nothing. System.Console is the suggested replacement in console
    ''' applications.
    ''' </summary>
    Public Const FileSystemObject_GetStandardStream As String = "GetStandardStream method isn't supported. This replacement property always returns Nothing. Use the System.Console class if you're authoring a console application."
    Public Const FileSystemObject_ShareName As String = "ShareName property isn't supported. This replacement property always returns an empty string"
    ''' <summary>
    ''' DataFormats passes through to the object exposed by the inner ActiveX control instead of a
    ''' managed equivalent.
    ''' </summary>
    Public Const DataGrid_DataFormats As String = "The DataFormats property isn't fully supported. This replacement property returns the DataFormats object returned by the inner ActiveX control."
    ''' <summary>
    ''' In BeforeNavigate2, the pDisp, Flags, PostData and Headers parameters always arrive as
    ''' Nothing, so handlers must not dereference them.
    ''' </summary>
    Public Const WebBrowser_BeforeNavigate2 As String = "The pDisp, Flags, PostData and Headers parameters of the BeforeNavigate2 event are not supported, and are always Nothing."
    Public Const WebBrowser_NavigateComplete2 As String = "The pDisp parameter of the BeforeNavigate2 event isn't supported, and is always Nothing."
    Public Const WebBrowser_DocumentComplete As String = "The pDisp and URL parameters of the BeforeNavigate2 event aren't supported, and are always Nothing."
    ''' <summary>
    ''' DownloadBegin and DownloadComplete are not raised. FileDownload is offered as the
    ''' alternative, with the parameter limits in WebBrowser_FileDownload.
    ''' </summary>
    Public Const WebBrowser_DownloadBegin As String = "The DownloadBegin event is not supported. You may use the FileDownload event however."
    Public Const WebBrowser_DownloadComplete As String = "The DownloadComplete event is not supported. You may use the FileDownload event however."
    Public Const WebBrowser_FileDownload As String = "The ActiveDocument and Cancel parameters of the FileDownload event are not supported."
    Public Const WebBrowser_NavigateError As String = "The NavigateError event is not supported."
    Public Const WebBrowser_NewWindow2 As String = "The pDisp parameter of the NewWindow2 event isn't supported, and is always Nothing."
    Public Const WebBrowser_PrintTemplateInstantiation As String = "The PrintTemplateInstantiation event is not supported."
    Public Const WebBrowser_PrintTemplateTeardown As String = "The PrintTemplateTeardown event is not supported."
    Public Const WebBrowser_PrivacyImpactedStateChange As String = "The PrivacyImpactedStateChange event is not supported."
    Public Const WebBrowser_PropertyChange As String = "The PropertyChange event is not supported."
    Public Const WebBrowser_SetPhishingFilterStatus As String = "The SetPhishingFilterStatus event is not supported."
    Public Const WebBrowser_SetSecureLockIcon As String = "The SetSecureLockIcon event is not supported."
    Public Const WebBrowser_StatusTextChange As String = "The Text parameter of the StatusTextChanged event isnt't supported, and is always Nothing."
    Public Const WebBrowser_TitleChange As String = "The TitleChange event is not supported."
    Public Const WebBrowser_UpdatePageStatus As String = "The UpdatePageStatus event is not supported."
    Public Const WebBrowser_WindowClosing As String = "The WindowClosing event is not supported."
    ''' <summary>
    ''' AddressBar and the other WebBrowser properties through Toolbar share one rule: they store
    ''' and return the assigned value, but the browser is not affected.
    ''' </summary>
    Public Const WebBrowser_AddressBar As String = "The AddressBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."
    Public Const WebBrowser_Application As String = "The Application property isn't supported. This replacement property always returns Nothing."
    Public Const WebBrowser_FullScreen As String = "The FullScreen property isn't supported. This replacement property retains the value assigned to it, but has no effect."
    Public Const WebBrowser_MenuBar As String = "The MenuBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."
    Public Const WebBrowser_Offline As String = "The Offline property isn't supported. This replacement property retains the value assigned to it, but has no effect."
    Public Const WebBrowser_RegisterAsBrowser As String = "The RegisterAsBrowser property isn't supported. This replacement property retains the value assigned to it, but has no effect."
    Public Const WebBrowser_Resizable As String = "The Resizable property isn't supported. This replacement property retains the value assigned to it, but has no effect."
    Public Const WebBrowser_StatusBar As String = "The StatusBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."
    Public Const WebBrowser_TheaterMode As String = "The TheaterMode property isn't supported. This replacement property retains the value assigned to it, but has no effect."
    Public Const WebBrowser_Toolbar As String = "The Toolbar property isn't supported. This replacement property retains the value assigned to it, but has no effect."
    ''' <summary>
    ''' The listed window-related events are never raised while the control is hosted on a converted
    ''' form, so their handlers never run.
    ''' </summary>
    Public Const WebBrowser_ObsoleteEvents As String = "The ClientToHostWindow,OnVisible,WindowSetHeight,WindowSetLeft,WindowSetTop,WindowSetWidth,WindowSetResizable events are never raised if the control is hosted on a VB2005 form"
    ''' <summary>
    ''' Extender returns the control itself, so members reached through Extender resolve on the
    ''' control.
    ''' </summary>
    Public Const UserControl_Extender As String = "The Extender property isn't supported. This replacement property always returns a reference to the control itself."
    ''' <summary>
    ''' ContainedControls returns the controls in the Controls6 collection.
    ''' </summary>
    Public Const UserControl_ContainedControls As String = "The ContainedControls property isn't supported. This replacement property always returns the controls in the Controls6 collection."
    Public Const UserControl_DataMembers As String = "The DataMembers property isn't supported. This replacement property always returns Nothing."
    ''' <summary>
    ''' ClipBehavior reads 0 and rejects non-zero values. MaskPicture and MaskColor, in the next
    ''' texts, likewise accept only Nothing and black.
    ''' </summary>
    Public Const UserControl_ClipBehavior As String = "The ClipBehavior property isn't supported. It always returns 0-None, assigning a non-zero value throws an exception."
    Public Const UserControl_MaskPicture As String = "The MaskPicture property isn't supported. It always returns Nothing, assigning a non-Nothing value throws an exception."
    Public Const UserControl_MaskColor As String = "The MaskColor property isn't supported. It always returns 0-Black, assigning a different color throws an exception."
    ''' <summary>
    ''' AsyncRead completes synchronously. AsyncReadComplete therefore fires right after the call,
    ''' as described by UserControl_AsyncReadComplete, and CancelAsyncRead does nothing.
    ''' </summary>
    Public Const UserControl_AsyncRead As String = "The AsyncRead method isn't fully supported. This replacement method reads the property in a synchronous fashion."
    Public Const UserControl_CancelAsyncRead As String = "The CancelAsyncRead method isn't supported. This replacement method does nothing."
    Public Const UserControl_AccessKeys As String = "The AccessKeys property isn't supported. This replacement property doesn't affect the way hotkeys are handled."
    ''' <summary>
    ''' HitBehavior reads 1 (UseRegion) and throws on any other value.
    ''' </summary>
    Public Const UserControl_HitBehavior As String = "The HitBehavior property isn't supported. This replacement property always returns 1-UseRegion, assigning a different value throws an exception."
    Public Const UserControl_HyperLink As String = "The HyperLink property isn't supported. This replacement property always returns Nothing."
    Public Const UserControl_PropertyPages As String = "The PropertyPages property isn't supported. This replacement property does nothing."
    Public Const UserControl_AccessKeyPress As String = "The AccessKeyPress event isn't supported."
    Public Const UserControl_AsyncReadProgress As String = "The AsyncReadProgress event isn't supported."
    Public Const UserControl_AsyncReadComplete As String = "The AsyncReadComplete event isn't fully supported. This event fires immediately after invoking the AsyncRead method."
    Public Const UserControl_GetDataMember As String = "The GetDataMember event isn't supported."
    Public Const UserControl_HitTest As String = "The HitTest event isn't supported."
    ''' <summary>
    ''' The AmbientProperties texts describe read-only replacements that return fixed values: False,
    ''' Nothing or 0 (General).
    ''' </summary>
    Public Const AmbientProperties_MessageReflect As String = "The MessageReflect property isn't supported. This replacement property always returns False."
    Public Const AmbientProperties_Palette As String = "The Palette property isn't supported. This replamented property always returns Nothing."
    Public Const AmbientProperties_ShowGrabHandles As String = "The ShowGrabHandles property isn't supported. This replacement property always returns False."
    Public Const AmbientProperties_ShowHatching As String = "The ShowHatching property isn't supported. This replacement property always returns False."
    Public Const AmbientProperties_TextAlign As String = "The TextAlign property isn't supported. This replacement property always returns 0-General."
    Public Const AmbientProperties_UIDead As String = "The UIDead property isn't supported. This replacement property always returns False."
    Public Const UserDocument_Scroll As String = "The Scroll event isn't supported"
    Public Const UserDocument_SetViewport As String = "The SetViewport method isn't supported. This replacement method does nothing."
    ''' <summary>
    ''' ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange and MinWidth store what
    ''' is assigned but have no visible effect.
    ''' </summary>
    Public Const UserDocument_ObsoleteProperties As String = "The ContinuousScroll,HScrollSmallChange,ScrollBars,VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect."
    ''' <summary>
    ''' The Viewport properties map in order: ViewportHeight to Height, ViewportLeft to Left,
    ''' ViewportTop to Top, and ViewportWidth to Width.
    ''' </summary>
    Public Const UserDocument_ViewportProperties As String = "The ViewportHeight,ViewportLeft,ViewportTop,and ViewportWidth properties aren't supported. These replacement properties return the value of the Height,Left,Top, and Width properties, respectively."
End Class
