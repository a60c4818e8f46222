Imports System.IO

''' <summary>
''' The VB6 App object: the program's name, folder, version and help file.
''' </summary>
<VB6Object("VB.App")> _
Public Class VB6App

    Private m_HelpFile As String
    Private m_Title As String

    Private ReadOnly Property ClientAssemblyInfo As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            If VB6SpecialMethods.ClientInfo IsNot Nothing Then Return VB6SpecialMethods.ClientInfo
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetExecutingAssembly()))
        End Get
    End Property

    ''' <summary>
    ''' The program's file name without its extension.
    ''' </summary>
    Public ReadOnly Property EXEName As String
        Get
            Return ClientAssemblyInfo.AssemblyName
        End Get
    End Property

    ''' <summary>
    ''' The program's folder, without a trailing separator.
    ''' </summary>
    Public ReadOnly Property Path As String
        Get
            Return ClientAssemblyInfo.DirectoryPath.TrimEnd(IO.Path.DirectorySeparatorChar)
        End Get
    End Property

    ''' <summary>
    ''' The help file the controls open; it starts as the one InitializeVB6Library was given.
    ''' </summary>
    Public Property HelpFile As String
        Get
            If m_HelpFile Is Nothing Then m_HelpFile = If(VB6SpecialMethods.ClientHelpFile, "")
            Return m_HelpFile
        End Get
        Set(ByVal value As String)
            m_HelpFile = value
        End Set
    End Property

    Public Property Title As String
        Get
            If m_Title Is Nothing Then m_Title = ClientAssemblyInfo.Title
            Return m_Title
        End Get
        Set(ByVal value As String)
            m_Title = value
        End Set
    End Property

    Public ReadOnly Property Major As Integer
        Get
            Return ClientAssemblyInfo.Version.Major
        End Get
    End Property

    Public ReadOnly Property Minor As Integer
        Get
            Return ClientAssemblyInfo.Version.Minor
        End Get
    End Property

    Public ReadOnly Property Revision As Integer
        Get
            Return ClientAssemblyInfo.Version.Revision
        End Get
    End Property

End Class
