Imports System.Drawing.Printing

''' <summary>
''' The VB6 Printers collection: a VB6Printer for each printer the system knows.
''' </summary>
<VB6Object("VB.Printers", DefaultMember:="Item")> _
Public Class VB6Printers
    Implements IEnumerable

    Private Function GetPrinters() As List(Of VB6Printer)
        Dim printers As New List(Of VB6Printer)
        For Each name As String In PrinterSettings.InstalledPrinters
            printers.Add(New VB6Printer(name))
        Next
        Return printers
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return PrinterSettings.InstalledPrinters.Count
        End Get
    End Property

    ''' <summary>
    ''' A printer by its position from 0; error 9 past the end.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As VB6Printer
        Get
            Dim printers As List(Of VB6Printer) = GetPrinters()
            If index < 0 OrElse index >= printers.Count Then Err.Raise(9)
            Return printers(index)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetPrinters().GetEnumerator()
    End Function

End Class
