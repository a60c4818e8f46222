' Checks that each column of a table definition is named like an identifier; without DATA_SUPPORT
' the check throws NotImplementedException instead.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Public Module VB6DBUtilMethods
    <Obsolete("This method always returns an empty string.")> _
    Public Function NextConnect() As String
        Return ""
    End Function

    Public Function ValidFieldNames(tblDef As DAO.TableDef) As Boolean
#If DATA_SUPPORT Then
        ' Stops at the first bad name, and a table with no columns passes.
        For Each fld As Data.DataColumn In tblDef.Columns
            If InvalidColumn(fld.ColumnName) Then
                Return False
            End If
        Next
        Return True
#Else
        Throw New NotImplementedException
#End If
    End Function

    ''' <summary>
    ''' A name is valid only if it is non-empty, starts with a letter and holds nothing but letters,
    ''' digits and underscores: "Qty_2" passes, while "2Qty" and "Unit Price" fail.
    ''' </summary>
    Private Function InvalidColumn(columnName As String) As Boolean
        If columnName.Length > 0 AndAlso Char.IsLetter(columnName.Chars(0)) Then
            For i As Integer = 0 To columnName.Length - 1
                If Not (Char.IsLetterOrDigit(columnName.Chars(i)) Or columnName.Chars(i) = "_"c) Then
                    Return True
                End If
            Next
            Return False
        Else
            Return True
        End If
    End Function

End Module
