Imports System.Windows.Forms
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing

#Disable Warning BC42309 ' XML comment tag is not well-formed.

''' <summary>
''' Startup setup, embedded assembly loading, and reflection helpers that read and write an object's
''' default member.
''' </summary>
Public Module VB6SpecialMethods

#Region "VB6 Client variables"

	''' <summary>
	''' The main client application
	''' </summary>
	Friend ClientAssembly As System.Reflection.Assembly
	Friend ClientProcess As System.Diagnostics.Process
	Friend ClientOpenForms As FormCollection
	Friend ClientInfo As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
	Friend ClientHelpFile As String
	Friend ClientHelpContextID As Integer
	Friend ClientUnattended As Boolean
#End Region

	Public ClientResourceManager As Resources.ResourceManager

	Friend WarningLevel As Integer = 3

	''' <summary>
	''' This always returns False. Both arguments are ignored.
	''' </summary>
	Public Function BreakOnCondition(level As Integer, Optional condition As Boolean = True) As Boolean
		Return False
	End Function
	''' <summary>
	''' Initialize the client variables, the error and assembly resolution handlers and the Forms6 collection.
	''' Only the first call has an effect.
	''' </summary>
	Public Sub InitializeVB6Library(assembly As Assembly, process As Process, openForms As FormCollection,
									 info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo, helpFile As String, helpContextID As Integer,
									 unattended As Boolean)
		' In design mode nothing is stored, so ClientAssembly stays Nothing and a later call at
		' run time still initializes.
		If VB6Utils.IsDesignMode Then Exit Sub

		' ClientAssembly doubles as the "already initialized" flag. Calls are only skipped later
		' if a non-Nothing assembly was passed the first time.
		If ClientAssembly IsNot Nothing Then
			Exit Sub
		End If
		ClientAssembly = assembly
		ClientProcess = process
		ClientOpenForms = openForms
		ClientInfo = info
		ClientHelpFile = helpFile
		ClientHelpContextID = helpContextID
		ClientUnattended = unattended

		VB6Utils.ParseClientAssembly()

		' trap unhandled exceptions
		AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf VB6Errors.UnhandledExceptionHandler

		' add support for embedded dll assemblies
		AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AppDomain_AssemblyResolve

		' Forms6 wraps the FormCollection passed in by the client.
		VB6Methods.Forms6 = New VB6Forms(ClientOpenForms)

	End Sub

	''' <summary>
	''' Support for embedded DLL assemblies
	''' </summary>
	Private Function AppDomain_AssemblyResolve(sender As Object, e As ResolveEventArgs) As System.Reflection.Assembly
		' e.Name is a full display name such as "Name, Version=..., Culture=...". Only the simple
		' name before the first comma is compared.
		Dim assemblyName As String = e.Name.Split(","c)(0)
		' Every loaded assembly's resources are scanned, and the first matching resource wins.
		For Each asm As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies
			For Each res As String In asm.GetManifestResourceNames
				' Only the segment right before ".dll" is compared. In "App.Lib.Foo.dll" that
				' segment is "Foo", so an assembly whose simple name contains a dot is never
				' matched here.
				If res.ToLower.EndsWith(".dll") Then
					' split extension
					Dim resParts As String() = res.Split("."c)
					' check the assembly name (it could be /xxx/yyy.dll or just yyy.dll)
					If Functions.EqualStrings(resParts(resParts.Length - 2), assemblyName) Then
						' we have a match: load the assembly
						Return LoadAssemblyFromManifestResources(asm, res)
					End If
				End If
			Next
		Next
		' Returning Nothing lets the runtime continue its normal resolution failure.
		Return Nothing
	End Function

	Public Function LoadAssemblyFromManifestResources(resAsm As System.Reflection.Assembly, resName As String) As System.Reflection.Assembly
		Using st As BinaryReader = New BinaryReader(resAsm.GetManifestResourceStream(resName))
			' The whole resource is read into memory. CInt limits it to Integer range.
			Dim bytes(CInt(st.BaseStream.Length) - 1) As Byte
			st.Read(bytes, 0, bytes.Length)
			' Loading from a byte array gives an assembly with no file location, and each call
			' loads a separate copy.
			Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.Load(bytes)
			Return asm
		End Using
	End Function

	Public Function InitializeFormChaining6(ParamArray arguments As String()) As Boolean
		Return VB6HiddenStartupForm.Run(arguments)
	End Function


	Public Function InvokeMethod6(obj As Object, methodName As String, ParamArray arguments As Object()) As Object
		' Public and non-public instance methods are searched by name. An overloaded name makes
		' GetMethod throw AmbiguousMatchException.
		Dim mi As MethodInfo = obj.GetType.GetMethod(methodName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.NonPublic)
		If mi IsNot Nothing Then
			Return mi.Invoke(obj, arguments)
		End If
		' A missing method returns Nothing instead of throwing.
		Return Nothing
	End Function

	Public Function AutoNew6(Of T As New)(ByRef obj As T) As T
		' This creates the instance on first use and writes it back through ByRef.
		If obj Is Nothing Then
			obj = New T
		End If
		Return obj
	End Function

	''' <summary>
	''' Return the object itself, maybe used in an assignment
	''' </summary>
	Public Function ByVal6(Of T)(obj As T) As T
		Return obj
	End Function
	''' <summary>
	''' Set an object to its default value (Nothing or zero) after disposing/releasing it.
	''' </summary>
	Public Sub SetNothing6(Of T)(ByRef obj As T)
		' exit if already null
		If obj Is Nothing Then Return
		' dispose obj if possible
		Dim disp As IDisposable = TryCast(obj, IDisposable)
		' Dispose runs before the COM release, while the object is still usable.
		If disp IsNot Nothing Then disp.Dispose()
		' release obj if necessary
		If Marshal.IsComObject(obj) Then
			' it doesn't necessarily reduce to zero
			Do While Marshal.ReleaseComObject(obj) > 0
			Loop
		End If
		' reset it to its default value
		obj = Nothing
	End Sub

	Public Function IsTypeOf6(obj As Object, type As Type) As Boolean
		' if obj is a variant, check wrapped object type instead
		If obj Is Nothing Then Return False
		Dim objtype As Type = obj.GetType()
		If objtype Is GetType(VB6Variant) Then Return IsTypeOf6(CType(obj, VB6Variant).Value, type)
		' handle special cases
		If type Is GetType(Object) Then
			' strings and value types aren't treated as objects
			Return (objtype IsNot GetType(String)) AndAlso (Not objtype.IsValueType)
		End If
		' Only Form, Control and interfaces accept derived types. Every other type needs an exact
		' match, so a subclass is not TypeOf its base class here.
		If type Is GetType(System.Windows.Forms.Form) OrElse
		   type Is GetType(System.Windows.Forms.Control) OrElse
		   type.IsInterface Then
			Return type.IsAssignableFrom(objtype)
		Else
			Return objtype Is type
		End If
	End Function

#Region "Default member"

	''' <summary>
	''' Returns the value of obj's default member. Leading args index arrays, and the remaining args
	''' go to the default member of the element found.
	''' </summary>
	Public Function GetDefaultMember6(obj As Object, ParamArray args As Object()) As Object
		' primitive values and missing arguments are returned as they are
		If Functions.IsPrimitiveType(obj) Then Return obj
		If VB6VariantMethods.IsMissing6(obj) Then Return obj
		If TypeOf obj Is VB6Variant Then
			Return GetDefaultMember6(CType(obj, VB6Variant).Value, args)
		ElseIf TypeOf obj Is VB6FixedString Then
			Return DirectCast(obj, VB6FixedString).Value
		ElseIf obj.GetType().Name.StartsWith("VB6FixedString_") AndAlso obj.GetType().GetProperty("Value") IsNot Nothing Then
			' Fixed-string types matched by name prefix are read through reflection.
			Return obj.GetType().InvokeMember("Value", BindingFlags.GetProperty, Nothing, obj, Nothing)
		ElseIf TypeOf obj Is System.Array Then
			If args Is Nothing OrElse args.Length = 0 Then Return obj
			Dim ar As System.Array = CType(obj, System.Array)
			Dim otherIndices As Object() = Nothing
			' The first Rank args index the array, and the rest go to the element. For a rank-2
			' array with args (1, 2, "x"), element (1, 2) is taken and "x" is passed to its
			' default member.
			Dim res As Object = ar.GetValue(GetIndicesArray(args, ar.Rank, otherIndices))
			Return GetDefaultMember6(res, otherIndices)
		ElseIf TypeOf obj Is IVB6Array Then
			If args Is Nothing OrElse args.Length = 0 Then Return obj
			Dim ar As IVB6Array = CType(obj, IVB6Array)
			Dim otherIndices As Object() = Nothing
			Dim res As Object = ar.GetValue(GetIndicesArray(args, ar.Rank, otherIndices))
			Return GetDefaultMember6(res, otherIndices)
		Else
			Dim memberInfo As System.Reflection.MemberInfo = VB6SpecialMethods.GetDefaultMemberInfo(obj)
			Dim value As Object
			If memberInfo Is Nothing Then
				value = obj
			ElseIf TypeOf memberInfo Is PropertyInfo Then
				value = DirectCast(memberInfo, PropertyInfo).GetValue(obj, args)
			ElseIf TypeOf memberInfo Is MethodInfo Then
				value = DirectCast(memberInfo, MethodInfo).Invoke(obj, args)
			ElseIf TypeOf memberInfo Is FieldInfo Then
				value = DirectCast(memberInfo, FieldInfo).GetValue(obj)
			Else
				Return obj
			End If
			' Color values are returned as OLE color integers.
			If TypeOf value Is Color Then
				' colors should be converted to ole colors
				value = VBMigrationStudio_SupportMethods.ToOleColor6(DirectCast(value, Color))
			End If
			Return value
		End If
	End Function

	''' <summary>
	''' The last arg is the value to assign. Any preceding args are indices or arguments for the
	''' default member.
	''' </summary>
	Public Sub SetDefaultMember6(ByRef obj As Object, ParamArray args As Object())
		' special case when obj is nothing or an array
		If obj Is Nothing OrElse IsArray(obj) Then
			' several arguments may be assigned as a whole array
			If args.Length > 1 Then
				Dim isArrayAssignment As Boolean = True
				For i As Integer = 0 To args.Length - 1
					If i < args.Length - 1 Then
						' all other items must be numbers
						If args(i) Is Nothing Then
							Exit For
						ElseIf Not IsNumeric(args(i)) Then
							Exit For
						End If
					End If
					' it's an array assignment only if all items have the same type
					If args(i) Is Nothing OrElse args(i).GetType IsNot args(0).GetType Then
						isArrayAssignment = False
						Exit For
					End If
				Next
				If isArrayAssignment Then
					' The args array itself becomes the new value of obj.
					obj = args
					Return
				End If
			End If
		End If

		' At least one arg is required. The value is taken off the end, and ReDim Preserve
		' shortens args to the indices, so a single arg leaves an empty array.
		Dim res As Object = args(args.Length - 1)
		ReDim Preserve args(args.Length - 2)
		' A primitive target has no default member and is replaced outright.
		If Functions.IsPrimitiveType(obj) Then
			obj = res
			Return
		End If
		If TypeOf obj Is VB6Variant Then
			Dim vbv As VB6Variant = CType(obj, VB6Variant)
			If Functions.IsPrimitiveType(vbv.Value) Then
				' A variant holding a primitive is replaced by a new variant rather than changed
				' in place.
				obj = New VB6Variant(res)
			Else
				' append the value and assign the default member of the wrapped value
				ReDim Preserve args(args.Length)
				' The value is put back at the end so the recursive call can strip it off again.
				args(args.Length - 1) = res
				SetDefaultMember6(vbv.Value, args)
			End If
		ElseIf TypeOf obj Is System.Array Then
			If args Is Nothing OrElse args.Length = 0 Then
				obj = res
				Return
			End If
			Dim ar As System.Array = CType(obj, System.Array)
			Dim otherIndices As Object() = Nothing
			Dim indices As Integer() = GetIndicesArray(args, ar.Rank, otherIndices)
			' When every arg was used as an index, the element itself is the target.
			If otherIndices.Length = 0 Then
				If TypeOf res Is IConvertible Then
					' The value is converted to the element type before SetValue. For example, 3.7
					' stored into an Integer array becomes 4.
					res = Convert.ChangeType(res, ar.GetType.GetElementType)
				End If
				Dim element As Object = ar.GetValue(indices)
				' inspect element if it's an object
				If element IsNot Nothing AndAlso VB6VariantMethods.IsObject6(element) Then
					' it could have a default member
					SetDefaultMember6(ar.GetValue(indices), res)
				Else
					ar.SetValue(res, indices)
				End If
			Else
				' Leftover indices plus the value are forwarded to the element's default member.
				ReDim Preserve otherIndices(otherIndices.Length)
				otherIndices(otherIndices.Length - 1) = res
				SetDefaultMember6(ar.GetValue(indices), otherIndices)
			End If
			Return
		ElseIf TypeOf obj Is IVB6Array Then
			If args Is Nothing OrElse args.Length = 0 Then
				obj = res
				Return
			End If
			Dim ar As IVB6Array = CType(obj, IVB6Array)
			Dim otherIndices As Object() = Nothing
			Dim indices As Integer() = GetIndicesArray(args, ar.Rank, otherIndices)
			If otherIndices.Length = 0 Then
				If TypeOf res Is IConvertible Then
					res = Convert.ChangeType(res, ar.GetType.GetElementType)
				End If
				' inspect element if it's an object
				If ar.GetValue(indices) IsNot Nothing AndAlso VB6VariantMethods.IsObject6(ar.GetValue(indices)) Then
					' it could have a default member
					SetDefaultMember6(ar.GetValue(indices), res)
				Else
					ar.SetValue(res, indices)
				End If
			Else
				ReDim Preserve otherIndices(otherIndices.Length)
				otherIndices(otherIndices.Length - 1) = res
				SetDefaultMember6(ar.GetValue(indices), otherIndices)
			End If
			Return
		End If

		' GetDefaultMemberInfo() caches obtained MemberInfo objects
		Dim mi As MemberInfo = GetDefaultMemberInfo(obj)
		If mi Is Nothing Then
			' the object doesn't have a default member
			obj = res
		ElseIf TypeOf mi Is PropertyInfo Then
			Dim propInfo As PropertyInfo = DirectCast(mi, PropertyInfo)
			' This is the number of index parameters the default property declares.
			Dim pindex As Integer = propInfo.GetIndexParameters().Length
			' convert int to Color before assigning default member
			If TypeOf res Is Integer AndAlso propInfo.PropertyType Is GetType(Color) Then
				res = VBMigrationStudio_SupportMethods.FromOleColor6(res)
			End If
			' When the arg count matches the property's index count, the property is set directly.
			' A read-only property forwards the assignment to the default member of the object it
			' returns.
			If pindex = args.Length Then
				If propInfo.CanWrite Then
					propInfo.SetValue(obj, res, args)
				Else
					' redirect the assignment to its default member
					SetDefaultMember6(propInfo.GetValue(obj, args), res)
				End If
			ElseIf pindex = 0 Then
				' A parameterless default property with extra args applies those args to the
				' object the property returns.
				Dim o As Object = propInfo.GetValue(obj, Nothing)
				' add an argument and try again
				ReDim Preserve args(args.Length)
				args(args.Length - 1) = res
				' test and assign args and default member of o
				SetDefaultMember6(o, args)
			Else
				' Any other mismatch between the args and the index parameters is rejected.
				Throw New ArgumentException("Unsupported syntax")
			End If
		ElseIf TypeOf mi Is FieldInfo Then
			Dim fieldInfo As FieldInfo = DirectCast(mi, FieldInfo)
			' convert int to Color before assigning default member
			If TypeOf res Is Integer AndAlso fieldInfo.FieldType Is GetType(Color) Then
				res = VBMigrationStudio_SupportMethods.FromOleColor6(res)
			End If
			fieldInfo.SetValue(obj, res)
		ElseIf TypeOf mi Is MethodInfo Then
			Throw New ArgumentException("Default member for type " & obj.GetType.FullName & " is a method and can't be assigned")
		Else
			obj = res
		End If
	End Sub

	Private Function GetIndicesArray(args As Object(), numargs As Integer, ByRef otherIndices As Object()) As Integer()
		' The first numargs args become Integer indices, and the rest are returned in
		' otherIndices. If there are fewer args than numargs, the trailing indices stay 0.
		Dim indices(numargs - 1) As Integer
		If args.Length > numargs Then
			ReDim otherIndices(args.Length - numargs - 1)
		Else
			ReDim otherIndices(-1)
		End If
		For i As Integer = 0 To args.Length - 1
			If i < numargs Then
				' CType rounds non-integer numbers, so 2.5 becomes 2.
				indices(i) = CType(args(i), Integer)
			Else
				otherIndices(i - numargs) = args(i)
			End If
		Next
		Return indices
	End Function

	Friend Function GetDefaultMemberInfo(obj As Object) As System.Reflection.MemberInfo
		Dim objType As Type = obj.GetType()
		Dim defMember As MemberInfo = Nothing
		' Results are cached per Type, including Nothing, so each type is inspected only once.
		If objType.FullName = "System.__ComObject" Then
			Throw New ArgumentException("Default member discovery for System.__ComObject objects isn't supported.")
		ElseIf Not DefaultMemberInfos.TryGetValue(objType, defMember) Then
			defMember = GetDefaultMemberInfo(objType)
			DefaultMemberInfos.Add(objType, defMember)
		End If
		Return defMember
	End Function

	Private Function GetDefaultMemberInfo(targetType As Type) As MemberInfo
		' VB6ObjectAttribute makes this simple
		Dim attrVB6Object As VB6ObjectAttribute = Functions.GetCustomAttribute(Of VB6ObjectAttribute)(targetType)
		' Lookup order: VB6ObjectAttribute, then DefaultMemberAttribute, then
		' DefaultPropertyAttribute, then a property with DispID 0, then a method with DispID 0.
		If attrVB6Object IsNot Nothing AndAlso Not String.IsNullOrEmpty(attrVB6Object.DefaultMember) Then
			' When the name has overloads, the first member with that name is used.
			Return targetType.GetMember(attrVB6Object.DefaultMember)(0)
		End If

		' use DefaultMemberAttribute
		Dim dma As MemberInfo() = targetType.GetDefaultMembers()
		If dma IsNot Nothing AndAlso dma.Length > 0 Then
			Return dma(0)
		End If

		' try with class-level DefaultPropertyAttribute
		Dim attrPi As DefaultPropertyAttribute = Functions.GetCustomAttribute(Of DefaultPropertyAttribute)(targetType)
		' An unknown property name gives Nothing, which is then cached as "no default member".
		If attrPi IsNot Nothing Then Return targetType.GetProperty(attrPi.Name)

		' finally, look for a member whose DispID is 0
		Dim attrDispId As DispIdAttribute = Nothing
		' try with properties
		For Each pi As MemberInfo In targetType.GetProperties
			If Functions.TryGetCustomAttribute(Of DispIdAttribute)(pi, attrDispId) Then
				If attrDispId.Value = 0 Then Return pi
			End If
		Next
		' then try with methods
		For Each mi As MemberInfo In targetType.GetMethods
			If Functions.TryGetCustomAttribute(Of DispIdAttribute)(mi, attrDispId) Then
				If attrDispId.Value = 0 Then Return mi
			End If
		Next
		Return Nothing

	End Function

	''' <summary>
	''' This cache is shared by all callers for the lifetime of the process.
	''' </summary>
	Private DefaultMemberInfos As New Dictionary(Of Type, MemberInfo)

#End Region

	Private m_KeepAliveObjects6 As List(Of Object)
	''' <summary>
	''' This is a list of all VB6 objects that must survive even
	''' if there is no visible reference to them (those in
	''' a collection and those with dynamic properties, for example)
	''' </summary>
	Public ReadOnly Property KeepAliveObjects6 As List(Of Object)
		Get
			' Created on first access. Objects added here stay reachable until they are removed.
			If m_KeepAliveObjects6 Is Nothing Then m_KeepAliveObjects6 = New List(Of Object)
			Return m_KeepAliveObjects6
		End Get
	End Property

End Module
