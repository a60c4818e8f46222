' Stand-in for the Script Control (MSScriptControl). No VBScript engine can be had here:
' JScript code runs in the Jint JavaScript interpreter; with any other Language, AddCode, Eval,
' ExecuteStatement and Run raise error 438 ("Object doesn't support this property or method").
' A script error fills Error, raises the Error event, then raises its number to the caller.
Imports Jint

Namespace MSScriptControl

    Public Enum ScriptControlStates
        Initialized = 0
        Connected = 1
    End Enum

    ''' <summary>
    ''' The last script error.
    ''' </summary>
    Public Class [Error]
        Public Property Number As Integer
        Public Property Description As String = ""
        Public Property Source As String = ""
        Public Property Text As String = ""
        Public Property Line As Integer
        Public Property Column As Integer

        Public Sub Clear()
            Number = 0
            Description = ""
            Source = ""
            Text = ""
            Line = 0
            Column = 0
        End Sub
    End Class

    ''' <summary>
    ''' The modules code is added to; only the global one exists here.
    ''' </summary>
    Public Class Modules
        ''' <summary>
        ''' Count is fixed at 1 and this class has no Add. The Script Control's Modules collection
        ''' can gain named modules beyond the global one.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return 1
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The names of the functions the added code declares.
    ''' </summary>
    Public Class Procedures
        Implements IEnumerable

        ''' <summary>
        ''' The items are bare name strings, read from the added code's text. The Script Control's
        ''' Procedures collection holds Procedure objects with a name, an argument count and a
        ''' return flag.
        ''' </summary>
        Friend ReadOnly Names As New List(Of String)

        Public ReadOnly Property Count As Integer
            Get
                Return Names.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As String
            Get
                Return Names(index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Names.GetEnumerator()
        End Function
    End Class

    Public Interface IScriptControl
        Property Language As String
        Property State As ScriptControlStates
        Property SitehWnd As Integer
        Property Timeout As Integer
        Property AllowUI As Boolean
        Property UseSafeSubset As Boolean
        ReadOnly Property Modules As Modules
        ReadOnly Property [Error] As [Error]
        ReadOnly Property CodeObject As Object
        ReadOnly Property Procedures As Procedures
        Sub _AboutBox()
        Sub AddObject(ByVal Name As String, ByVal [Object] As Object, Optional ByVal AddMembers As Boolean = False)
        Sub Reset()
        Sub AddCode(ByVal Code As String)
        Function Eval(ByVal Expression As String) As Object
        Sub ExecuteStatement(ByVal Statement As String)
        Function Run(ByVal ProcedureName As String, ByVal Parameters() As Object) As Object
    End Interface

    Public Interface ScriptControl
        Inherits IScriptControl
        Shadows Event [Error]()
        Shadows Event Timeout()
    End Interface

    Public Class ScriptControlClass
        Implements ScriptControl

        Private m_Engine As Engine
        Private ReadOnly m_Error As New [Error]()
        Private ReadOnly m_Procedures As New Procedures()
        Private ReadOnly m_Modules As New Modules()

        Public Event ScriptError() Implements ScriptControl.Error
        Public Event ScriptTimeout() Implements ScriptControl.Timeout

        Public Property Language As String = "" Implements IScriptControl.Language
        Public Property State As ScriptControlStates Implements IScriptControl.State
        ''' <summary>
        ''' SitehWnd, AllowUI and UseSafeSubset are only stored, and nothing in this stub reads
        ''' them. The Script Control uses them for the parent window of its dialogs, for whether the
        ''' script may show UI, and for refusing objects not marked safe.
        ''' </summary>
        Public Property SitehWnd As Integer Implements IScriptControl.SitehWnd
        Public Property Timeout As Integer = 10000 Implements IScriptControl.Timeout
        Public Property AllowUI As Boolean = True Implements IScriptControl.AllowUI
        Public Property UseSafeSubset As Boolean Implements IScriptControl.UseSafeSubset

        Public ReadOnly Property Modules As Modules Implements IScriptControl.Modules
            Get
                Return m_Modules
            End Get
        End Property

        Public ReadOnly Property LastError As [Error] Implements IScriptControl.Error
            Get
                Return m_Error
            End Get
        End Property

        Public ReadOnly Property CodeObject As Object Implements IScriptControl.CodeObject
            Get
                Return GetEngine().Global
            End Get
        End Property

        Public ReadOnly Property Procedures As Procedures Implements IScriptControl.Procedures
            Get
                Return m_Procedures
            End Get
        End Property

        ''' <summary>
        ''' This is empty here, where the Script Control shows its About box.
        ''' </summary>
        Public Sub _AboutBox() Implements IScriptControl._AboutBox
        End Sub

        ''' <summary>
        ''' The JavaScript engine; one that runs no longer than Timeout milliseconds (-1: no limit).
        ''' </summary>
        Private Function GetEngine() As Engine
            Dim lang As String = If(Language, "").ToUpperInvariant()
            If lang <> "JSCRIPT" AndAlso lang <> "JAVASCRIPT" Then Err.Raise(438, "ScriptControl", "Object doesn't support this property or method")
            If m_Engine Is Nothing Then
                m_Engine = New Engine(Sub(options) options.Constraint(New TimeoutConstraint(Me)))
            End If
            Return m_Engine
        End Function

        ''' <summary>
        ''' Stops a script that runs longer than the Timeout in force when it starts.
        ''' </summary>
        Private Class TimeoutConstraint
            Inherits Constraint
            Private ReadOnly m_Control As ScriptControlClass
            Private m_Deadline As Date

            Public Sub New(ByVal control As ScriptControlClass)
                m_Control = control
            End Sub

            Public Overrides Sub Reset()
                m_Deadline = If(m_Control.Timeout > 0, Date.UtcNow.AddMilliseconds(m_Control.Timeout), Date.MaxValue)
            End Sub

            Public Overrides Sub Check()
                If Date.UtcNow > m_Deadline Then Throw New TimeoutException()
            End Sub
        End Class

        ''' <summary>
        ''' Runs script work; a script error fills Error, raises the Error (or Timeout) event and
        ''' then raises 1002 for a syntax error, 5022 for an exception the script threw or its
        ''' other run-time errors, and -2147467260 for a timeout.
        ''' </summary>
        Private Function Guard(ByVal work As Func(Of Object), ByVal text As String) As Object
            m_Error.Clear()
            Try
                Return work()
            Catch ex As Exception
                m_Error.Text = text
                m_Error.Description = ex.Message
                m_Error.Source = "Microsoft JScript"
                Dim kind As String = ex.GetType().Name
                ' Jint reports a parse error as a JavaScriptException whose error is a SyntaxError.
                Dim jsError = TryCast(TryCast(ex, Runtime.JavaScriptException)?.Error, Native.Object.ObjectInstance)
                If jsError IsNot Nothing AndAlso jsError.Get("name").ToString() = "SyntaxError" Then kind = "SyntaxErrorException"
                Select Case kind
                    Case "TimeoutException"
                        m_Error.Number = -2147467260
                        RaiseEvent ScriptTimeout()
                    Case "SyntaxErrorException", "ParseErrorException"
                        m_Error.Number = 1002
                        RaiseEvent ScriptError()
                    Case Else
                        m_Error.Number = 5022
                        RaiseEvent ScriptError()
                End Select
                Err.Raise(m_Error.Number, m_Error.Source, m_Error.Description)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' AddMembers is ignored and the object is bound under Name only. With True, the Script
        ''' Control also lets script use the object's members without the name.
        ''' </summary>
        Public Sub AddObject(ByVal Name As String, ByVal [Object] As Object, Optional ByVal AddMembers As Boolean = False) Implements IScriptControl.AddObject
            GetEngine().SetValue(Name, [Object])
        End Sub

        Public Sub Reset() Implements IScriptControl.Reset
            m_Engine = Nothing
            m_Procedures.Names.Clear()
            m_Error.Clear()
        End Sub

        Public Sub AddCode(ByVal Code As String) Implements IScriptControl.AddCode
            Dim engine As Engine = GetEngine()
            Guard(Function() engine.Execute(Code), Code)
            For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(Code, "\bfunction\s+([A-Za-z_$][\w$]*)")
                If Not m_Procedures.Names.Contains(m.Groups(1).Value) Then m_Procedures.Names.Add(m.Groups(1).Value)
            Next
        End Sub

        Public Function Eval(ByVal Expression As String) As Object Implements IScriptControl.Eval
            Dim engine As Engine = GetEngine()
            Return Guard(Function() engine.Evaluate(Expression).ToObject(), Expression)
        End Function

        Public Sub ExecuteStatement(ByVal Statement As String) Implements IScriptControl.ExecuteStatement
            Dim engine As Engine = GetEngine()
            Guard(Function() engine.Execute(Statement), Statement)
        End Sub

        Public Function Run(ByVal ProcedureName As String, ByVal Parameters() As Object) As Object Implements IScriptControl.Run
            Dim engine As Engine = GetEngine()
            Return Guard(Function() engine.Invoke(ProcedureName, Parameters).ToObject(), ProcedureName)
        End Function
    End Class

End Namespace
