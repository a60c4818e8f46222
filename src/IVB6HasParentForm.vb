''' <summary>
''' An object that can be owned by a form
''' </summary>
Public Interface IVB6HasParentForm

    ''' <summary>
    ''' The parent form
    ''' </summary>
    ''' <value>
    ''' Sets the parent form
    ''' </value>
    ''' <returns>
    ''' Gets the parent form
    ''' </returns>
    Property ParentForm() As IVB6ComponentContainer

End Interface
