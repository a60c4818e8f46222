Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Lets the designer pick a bound control's DataSource among the form's data controls.
''' </summary>
Public Class DataSourceConverter
    Inherits ReferenceConverter

    Public Sub New()
        MyBase.New(GetType(IVB6DataSource))
    End Sub
End Class

''' <summary>
''' Edits DataSource in the designer's drop-down list, through DataSourceConverter.
''' </summary>
Public Class DataSourceEditor
    Inherits UITypeEditor
End Class
