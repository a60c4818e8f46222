Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Implements the class: Clipboard object
''' </summary>
<VB6Object("VB.Clipboard")> Public Class VB6Clipboard

    Public Sub Clear()
        My.Computer.Clipboard.Clear()
        m_Data = New DataObject()
    End Sub

    ''' <summary>
    ''' Defaults to bitmap, matching the legacy Clipboard object's default.
    ''' </summary>
    Public Function GetData(Optional ByVal format As VBRUN.ClipBoardConstants = VBRUN.ClipBoardConstants.vbCFBitmap) As Object
        Dim dataFormat As String = ClipboardConstant2DataFormat(format)
        Dim value As Object = My.Computer.Clipboard.GetData(dataFormat)
        ' Mono's clipboard gives no picture back: while it still holds the format, the data that
        ' SetData put there is returned.
        If value Is Nothing AndAlso My.Computer.Clipboard.ContainsData(dataFormat) Then value = m_Data.GetData(dataFormat)
        Return value
    End Function

    ' The formats set since the last Clear, which stay side by side on the clipboard as in VB6.
    Private m_Data As New DataObject()

    Public Function GetFormat(ByVal format As VBRUN.ClipBoardConstants) As Boolean
        Return My.Computer.Clipboard.ContainsData(ClipboardConstant2DataFormat(format))
    End Function

    ''' <summary>
    ''' A format of -1 (the default) reads unformatted text. Any value other than vbCFRTF reads
    ''' plain Text.
    ''' </summary>
    Public Function GetText(Optional ByVal format As Integer = -1) As String
        If format = -1 Then
            Return My.Computer.Clipboard.GetText()
        Else
            Return My.Computer.Clipboard.GetText(ClipboardConstant2TextDataFormat(format))
        End If
    End Function

    Public Sub SetData( _
            ByVal data As Object, _
            Optional ByVal format As VBRUN.ClipBoardConstants = VBRUN.ClipBoardConstants.vbCFBitmap)

        m_Data.SetData(ClipboardConstant2DataFormat(format), data)

        ' A DIB is stored under both Bitmap and Dib, so readers asking for either format find it.
        If format = VBRUN.ClipBoardConstants.vbCFDIB Then _
                m_Data.SetData(DataFormats.Dib, data)
        My.Computer.Clipboard.SetDataObject(m_Data)
    End Sub

    Public Sub SetText(ByVal str As String, Optional ByVal format As Integer = -1)
        ' -1 is the default; vbCFRTF is below 0 too.
        If format = -1 Then
            m_Data.SetText(str)
        Else
            m_Data.SetText(str, ClipboardConstant2TextDataFormat(format))
        End If
        My.Computer.Clipboard.SetDataObject(m_Data)
    End Sub

#Region "Conversion Utils"
    Private Function ClipboardConstant2DataFormat(ByVal format As Integer) As String
        Select Case format
            Case VBRUN.ClipBoardConstants.vbCFBitmap : Return DataFormats.Bitmap
            ' vbCFDIB maps to Bitmap too, so GetData and GetFormat with vbCFDIB look at the Bitmap
            ' entry.
            Case VBRUN.ClipBoardConstants.vbCFDIB : Return DataFormats.Bitmap
            Case VBRUN.ClipBoardConstants.vbCFEMetafile : Return DataFormats.EnhancedMetafile
            Case VBRUN.ClipBoardConstants.vbCFFiles : Return DataFormats.FileDrop
            Case VBRUN.ClipBoardConstants.vbCFMetafile : Return DataFormats.MetafilePict
            Case VBRUN.ClipBoardConstants.vbCFPalette : Return DataFormats.Palette
            Case VBRUN.ClipBoardConstants.vbCFRTF : Return DataFormats.Rtf
            Case VBRUN.ClipBoardConstants.vbCFText : Return DataFormats.Text
            Case Else : Return ""
        End Select
    End Function

    Private Function ClipboardConstant2TextDataFormat(ByVal format As Integer) As TextDataFormat
        Select Case format
            Case VBRUN.ClipBoardConstants.vbCFRTF : Return TextDataFormat.Rtf
            Case Else : Return TextDataFormat.Text
        End Select
    End Function
#End Region

End Class
