Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Holds drag-and-drop or clipboard values keyed by VB6 clipboard format numbers. It converts
''' to and from a Windows Forms DataObject.
''' </summary>
<VB6Object("VBRUN.DataObject")>
Public Class VB6DataObject

    ' Constants to indicate the shell IDList format.
    Private Const ShellIDListArrayFormat As String = "Shell IDList Array"

    ' A dictionary contains the values currently written to the IDataObject instance. We need to pass this data to the
    ' provided IDataObject instance.
    Private valueDict As New Dictionary(Of Short, Object)

    ' Store the value of multiple files, which are going to be written to this object.
    '  We need to persist the object in order to support adding files after setting them as a format via SetData.
    ' VB6 restricts us to store file sets in a IDataObjectFiles instances only.
    Private m_Files As VB6DataObjectFiles

    Public Sub Clear()
        ' The file list is emptied but the same instance is kept, so references to Files stay
        ' valid.
        valueDict.Clear()
        If m_Files IsNot Nothing Then
            m_Files.Clear()
        End If
    End Sub

    Public ReadOnly Property Files As VB6DataObjectFiles
        Get
            ' m_Files must be assigned before EnsureDropFileFormat, which reads Files again.
            ' From then on GetFormat(15) is True, even while the list is empty.
            If m_Files Is Nothing Then
                m_Files = New VB6DataObjectFiles()
                Me.EnsureDropFileFormat()
            End If
            Return m_Files
        End Get
    End Property

    ''' <summary>
    ''' The format is only read. Both an unknown format and a format stored with a Nothing value
    ''' return Nothing.
    ''' </summary>
    Public Function GetData(ByRef format As Short) As Object
        Dim result As Object = Nothing
        valueDict.TryGetValue(format, result)
        Return result
    End Function

    Public Function GetFormat(ByRef format As Short) As Boolean
        Return valueDict.ContainsKey(format)
    End Function

    ''' <summary>
    ''' The value -32768 marks an omitted format. An Image gets 2, and anything else, including
    ''' Nothing, gets 1.
    ''' </summary>
    Public Sub SetData(Optional ByVal value As Object = Nothing, Optional ByVal format As Short = -32768)
        ' If no format is set, we need to determine the best matching format for the given object.
        If format = -32768 Then
            If TypeOf value Is Image Then
                format = 2 ' vbCFBitmap
            Else
                format = 1 ' vbCFText
            End If
        End If

        ' Handle file drop lists
        If format = 15 Then ' vbCFFiles

            ' Format 15 appends each string from value to Files instead of replacing the list.
            ' A value that is not an enumerable of strings ends the call, but names added
            ' before the failure stay in the list.
            Try
                If value IsNot Nothing Then
                    For Each fileName As String In CType(value, IEnumerable)
                        Me.Files.Add(fileName)
                    Next
                End If
                Me.EnsureDropFileFormat()
            Catch ex As Exception
                Return
            End Try

        Else

            ' Remove the format if it already exists
            GetNetDataFormat(format)
            ' The call above throws ArgumentException for an unsupported format before the
            ' dictionary changes. An existing entry is replaced, and a Nothing value keeps the
            ' format listed so RequestData can ask for it.
            If valueDict.ContainsKey(format) Then
                valueDict.Remove(format)
            End If

            ' Add the data.
            valueDict.Add(format, value)

        End If
    End Sub

    Private Sub EnsureDropFileFormat()
        Dim format As Short = 15 ' vbCFFiles

        ' Stores the list itself rather than a copy, so files added later appear under format
        ' 15.
        If Not valueDict.ContainsKey(format) Then
            valueDict.Add(format, Me.Files)
        End If

    End Sub

#Region " TO DER Translations "

    ' This region contains code, which translates formats between VB6 and .NET data objects.

    ''' <summary>
    ''' Provides the current set data to the provided data object. This enables the mechansim of the DataObject-class 
    ''' to provide the set data if the IDataObject instance is queried for the data values. This enables the data object to
    ''' process delayed rendering of the data values.
    ''' </summary>
    Friend Sub RequestData(ByVal sourceControl As Object)
        ' First we need to take care about all values which have a null value.
        ' Rise the setdata events for those values (e.g. OLEStartDrag or OLEGiveFeedback).

        ' Write the missing formats to a collection.
        Dim missingFormats As List(Of Short) = New List(Of Short)()

        ' Formats are collected first because the OLESetData handlers may call SetData, and
        ' changing valueDict during this loop would throw.
        For Each valuePair As KeyValuePair(Of Short, Object) In valueDict
            If valuePair.Value Is Nothing Then
                ' Store the format for further processing.
                missingFormats.Add(valuePair.Key)
            End If
        Next

        ' Now trigger the setdata event.

        Dim ctl = TryCast(sourceControl, IVB6Control)
        ' A control is tried before a form. Any other source raises no event.
        Dim frm = TryCast(sourceControl, VB6Form)

        For Each format As Short In missingFormats

            If ctl IsNot Nothing Then

                ' Passes this object and the format so the handler can supply the value
                ' through SetData.
                VB6Utils.DispatchEvent(ctl, "OLESetData", Me, format)

            ElseIf frm IsNot Nothing Then

                VB6Utils.DispatchEvent(frm, "OLESetData", Me, format)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Creates an IDataObject instance, containing all data set within this object via SetData.
    ''' </summary>
    Friend Function GetNetDataObject() As DataObject

        ' Values still set to Nothing are written as Nothing. Reading Files below creates the
        ' list and adds format 15 if neither existed yet.
        Dim result As New Windows.Forms.DataObject()

        For Each valuePair As KeyValuePair(Of Short, Object) In valueDict
            Dim netFormatName As String = GetNetDataFormat(valuePair.Key)
            result.SetData(netFormatName, valuePair.Value)
        Next

        ' Add items to the drop list
        If Me.Files.Count > 0 Then
            ' Replaces the plain format 15 entry written in the loop with a proper FileDrop
            ' string list.
            result.SetFileDropList(Me.Files)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Provides a visual basic 6.0 dataobject providing the values of the source object.
    ''' </summary>
    Friend Shared Function CreateFromNetDataObject(ByVal data As IDataObject) As VB6DataObject
        ' Only a Windows Forms DataObject offers GetFileDropList. For any other source a
        ' FileDrop entry is dropped, because GetVB6DataFormat returns 0 for it.
        Dim managedDataObject As Windows.Forms.DataObject = TryCast(data, Windows.Forms.DataObject)

        ' Create and initialize the result object.
        Dim result As New VB6DataObject

        ' Iterate all native data formats of the source object.
        For Each nativeFormatName As String In data.GetFormats(False)

            ' GetFormats(False) lists only formats stored as they are, not ones the source
            ' could convert to. Formats without a VB6 number map to 0 and are skipped.
            Dim format As Short = GetVB6DataFormat(nativeFormatName)

            If managedDataObject IsNot Nothing AndAlso nativeFormatName = DataFormats.FileDrop Then

                ' Proceed files by calling the GetFileDropList method.
                Dim droplist As Specialized.StringCollection = managedDataObject.GetFileDropList()

                If droplist IsNot Nothing Then
                    For Each value As String In droplist
                        ' Write a filename to the files collections.
                        result.Files.Add(value)
                    Next
                End If

            ElseIf format <> 0 Then

                ' We need to extract the data in a native way to allow processing of different stream formats.
                Try
                    Dim value As Object = data.GetData(nativeFormatName, False)

                    ' Add the new format to the data object.
                    result.SetData(value, format)

                Catch e As Exception
                    ' Do not process the data.
                    ' The value cannot be provided correctly. This can happen on extracting native formats.
                End Try
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Covnerts the VB6 data format to the .NET system format specifier.
    ''' </summary>
    Private Shared Function GetNetDataFormat(ByVal format As Short) As String
        ' Inverse of GetVB6DataFormat except for files: 15 maps to FileDrop here, but FileDrop
        ' maps back to 0.
        Select Case format
            Case 1 ' vbCFText
                Return DataFormats.Text
            Case 2 ' vbCFBitmap
                Return DataFormats.Bitmap
            Case 3 ' vbCFMetafile
                Return DataFormats.MetafilePict
            Case 8 ' vbCFDIB
                Return DataFormats.Dib
            Case 9 ' vbCFPalette
                Return DataFormats.Palette
            Case 14 ' vbCFEMetafile
                Return DataFormats.EnhancedMetafile
            Case 15 ' vbCFFiles
                Return DataFormats.FileDrop
            Case -16639 ' vbCFRTF
                Return DataFormats.Rtf
            Case -16640 ' vbCFLink
                Return DataFormats.SymbolicLink
            Case Else
                Throw New ArgumentException("Unsupported data format")
        End Select
    End Function

    ''' <summary>
    ''' Translates an .NET Format to a VB6 format. This method returns zero for formats not supported by VB6.
    ''' </summary>
    Private Shared Function GetVB6DataFormat(ByVal format As String) As Short
        Select Case format
            Case DataFormats.Text
                Return 1 ' vbCFText
            Case DataFormats.Bitmap
                Return 2 ' vbCFBitmap
            Case DataFormats.MetafilePict
                Return 3 ' vbCFMetafile
            Case DataFormats.Dib
                Return 8 ' vbCFDIB
            Case DataFormats.Palette
                Return 9 ' vbCFPalette
            Case DataFormats.EnhancedMetafile
                Return 14 ' vbCFEMetafile
            Case DataFormats.Rtf
                Return -16639 ' vbCFRTF
            Case DataFormats.SymbolicLink
                Return -16640 ' vbCFLink
            Case Else
                Return 0
        End Select
    End Function
#End Region

End Class


''' <summary>
''' Overloads hides the zero-based indexer only for calls made through this type. Code holding
''' it as a StringCollection still indexes from 0.
''' </summary>
<VB6Object("VBRUN.DataObjectFiles", DefaultMember:="Item")>
Public Class VB6DataObjectFiles
    Inherits StringCollection

    ''' <summary>
    ''' Maps the one-based VB6 index onto the zero-based collection.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As String
        Get
            ' Item(1) returns the first file, while 0 or Count+1 throws from StringCollection.
            Return MyBase.Item(index - 1)
        End Get
    End Property

    ''' <summary>
    ''' Removes the file at a one-based VB6 index.
    ''' </summary>
    Public Overloads Sub Remove(ByVal index As Integer)
        MyBase.RemoveAt(index - 1)
    End Sub

End Class
