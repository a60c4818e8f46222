Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' Base for data environments. Derived classes build their connections, commands and recordsets
''' through the Create helpers, and Dispose closes what is still open.
''' </summary>
<VB6Object("DERuntimeObjects.DataEnvironment")>
Public Class VB6DataEnvironment
    Implements IDisposable

    Private disposedValue As Boolean

    ''' <summary>
    ''' Empty hooks for derived classes. Terminate runs only from Dispose(True), after all three
    ''' collections have been cleared.
    ''' </summary>
    Protected Overridable Sub DataEnvironment_Initialize_VB6()
    End Sub

    Protected Overridable Sub DataEnvironment_Terminate_VB6()
    End Sub

    Public ReadOnly Property Name As String
        Get
            ' Uses the runtime type, so a derived environment reports its own class name
            ' rather than VB6DataEnvironment.
            Return ( _
              Me.GetType().Name)
        End Get
    End Property

    ' Implemented as an extension
    ' in the original VB6DataEnvironment implementation this is a VBA Collection

    Public ReadOnly Property Connections As VB6Connections
        Get
            Return m_Connections
        End Get
    End Property
    Private ReadOnly m_Connections As New VB6Connections

    ' Implemented as an extension
    ' in the original VB6DataEnvironment implementation this is a VBA Collection

    Public ReadOnly Property Commands As VB6Commands
        Get
            Return m_Commands
        End Get
    End Property
    Private ReadOnly m_Commands As New VB6Commands

    ' Implemented as an extension
    ' in the original VB6DataEnvironment implementation this is a VBA Collection

    Public ReadOnly Property Recordsets As VB6Recordsets
        Get
            Return m_Recordsets
        End Get
    End Property
    Private ReadOnly m_Recordsets As New VB6Recordsets


    ''' <summary>
    ''' Runs at most once, because later calls find disposedValue set and do nothing. Recordsets
    ''' are closed before the connections they run on.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called.

        If Me.disposedValue = False Then
            ' If disposing equals true, dispose all managed 
            ' and unmanaged resources.
            If disposing = True Then

                ' We need to close all recordsets
                For Each Recordset In Recordsets
                    ' State is tested with a bitwise And because ADO can report adStateOpen
                    ' combined with other state flags.
                    If Recordset.State And ADODB.ObjectStateEnum.adStateOpen Then
                        Recordset.Close()
                    End If
                Next

                ' We need to close all connections
                For Each Connection In Connections
                    If Connection.State And ADODB.ObjectStateEnum.adStateOpen Then
                        Connection.Close()
                    End If
                Next

                ' Dispose collections
                Me.Recordsets.Clear()
                ' Commands are removed without being closed first.
                Me.Connections.Clear()
                Me.Commands.Clear()

                ' Call the user-defined terminate method
                Me.DataEnvironment_Terminate_VB6()
            End If

            ' Note disposing has been done.
            Me.disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Nothing to finalize after Dispose has run.
        GC.SuppressFinalize(Me)
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    Public ReadOnly Property [Object]() As Object
        Get
            ' Stands in for the VB6 Object property by returning the environment itself.
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' Executes the command and sets the Active connection. It also opens the connection if it is not already open.
    ''' </summary>
    Protected Overridable Sub ExecuteCommand(ByVal command As ADODB.Command, ByVal connection As ADODB.Connection)
        ' A closed connection is opened here, while an open one is reused as it is. Whatever
        ' Execute returns is discarded.
        If connection.State = ADODB.ObjectStateEnum.adStateClosed Then connection.Open()
        command.ActiveConnection = connection
        command.Execute()
    End Sub

    ''' <summary>
    ''' Executes the command and sets the Active connection ans opens the recordset. It also opens the connection if it is not already open and closes the recordset if it is open.
    ''' </summary>
    Protected Overridable Sub ExecuteCommand(ByVal command As ADODB.Command, ByVal connection As ADODB.Connection, ByVal recordset As ADODB.Recordset)
        ' The recordset is closed first because ADO will not Open a recordset that is already
        ' open. Open runs the recordset's own Source, so the connection set here reaches the
        ' query only when the command passed in is that Source, as CreateRecordset arranges.
        If connection.State = ADODB.ObjectStateEnum.adStateClosed Then connection.Open()
        If recordset.State <> ADODB.ObjectStateEnum.adStateClosed Then recordset.Close()
        command.ActiveConnection = connection
        recordset.Open()
    End Sub


    ''' <summary>
    ''' Creates a connection and adds it to the connections-collection.
    ''' </summary>
    Protected Function CreateConnection(ByVal name As String, ByVal connectionString As String) As ADODB.Connection
        ' The connection is only configured here, and ExecuteCommand opens it on first use.
        Dim connection As ADODB.Connection = New ADODB.Connection()
        connection.ConnectionString = connectionString
        Me.Connections.Add(name, connection)

        Return connection
    End Function

    ''' <summary>
    ''' Creates a command and adds it to the commands-collection.
    ''' </summary>
    Protected Function CreateCommand(ByVal name As String, ByVal commandText As String, ByVal commandType As ADODB.CommandTypeEnum, Optional ByVal commandTimeout As Integer = -1, Optional ByVal prepared As Boolean = False) As ADODB.Command
        Dim command As ADODB.Command = New ADODB.Command()

        command.Name = name
        command.CommandText = commandText
        command.CommandType = commandType
        ' A timeout of -1 keeps the ADO default, while any other value, including 0, is
        ' applied.
        If commandTimeout <> -1 Then command.CommandTimeout = commandTimeout
        command.Prepared = prepared

        Me.Commands.Add(name, command)

        Return command
    End Function

    ''' <summary>
    ''' Creates a recordset and adds it to the recordsets-collection.
    ''' </summary>
    Protected Function CreateRecordset(ByVal name As String, ByVal command As ADODB.Command, Optional ByVal cursorLocation As Integer = -1, Optional ByVal lockType As Integer = -1, Optional ByVal maxRecords As Integer = -1, Optional ByVal cacheSize As Integer = -1) As ADODB.Recordset
        Dim recordset As ADODB.Recordset = New ADODB.Recordset()

        ' The command becomes the Source, so opening this recordset runs it. The recordset is
        ' not opened here. A value of -1 in any optional argument leaves the ADO default.
        recordset.Source = command
        If cursorLocation <> -1 Then recordset.CursorLocation = cursorLocation
        If lockType <> -1 Then recordset.LockType = lockType
        If maxRecords <> -1 Then recordset.MaxRecords = maxRecords
        If cacheSize <> -1 Then recordset.CacheSize = cacheSize

        Me.Recordsets.Add(name, recordset)

        Return recordset
    End Function

    Protected Function CreateParameter(ByVal command As ADODB.Command, ByVal name As String, Optional ByVal dataType As Integer = -1, Optional ByVal direction As Integer = -1, Optional ByVal size As Integer = -1, Optional ByVal precision As Integer = -1, Optional ByVal numericScale As Integer = -1) As ADODB.Parameter
        ' A value of -1 leaves that property at the ADO default. Parameters are appended in
        ' call order, so call this in the order the command expects them.
        Dim parameter = command.CreateParameter(name)

        If dataType <> -1 Then parameter.Type = dataType
        If direction <> -1 Then parameter.Direction = direction
        If size <> -1 Then parameter.Size = size
        If precision <> -1 Then parameter.Precision = precision
        If numericScale <> -1 Then parameter.NumericScale = numericScale

        command.Parameters.Append(parameter)

        Return parameter
    End Function

End Class
