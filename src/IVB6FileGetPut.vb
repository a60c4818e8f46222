''' <summary>
''' The Get and Put methods can be defined to follow some convention.
'''  </summary>
''' <summary>
''' recordNumber is a .NET Long, which is 64-bit, unlike the 32-bit VB6 Long. Write has no return
''' value, so unlike Read it cannot hand data back to the runtime.
''' </summary>
Public Interface IVB6FileGetPut
    ''' <summary>
    ''' Allows to define the way the object is read and marshalled in a VB 6 way.
    ''' </summary>
    ''' <param name="fileNumber">The file number</param>
    ''' <param name="recordNumber">The record number</param>
    ''' <param name="arrayIsDynamic">Identifies the array type</param>
    ''' <param name="stringIsFixedLength">Identifies if a string is in fixed lenght format</param>
    ''' <returns>
    ''' May return a VB6Variant object to instruct the runtime
    ''' which type of data is in the file or nothing if it is read by the class
    ''' </returns>
    Function Read(fileNumber As Integer, recordNumber As Long, arrayIsDynamic As Boolean,
                  stringIsFixedLength As Boolean) As Object

    ''' <summary>
    ''' Allows to define the way the object is wrote and marshalled in a VB 6 way.
    ''' </summary>
    ''' <param name="fileNumber">The file number</param>
    ''' <param name="recordNumber">The record number</param>
    ''' <param name="arrayIsDynamic">Identifies the array type</param>
    ''' <param name="stringIsFixedLength">Identifies if a string is in fixed lenght format</param>
    Sub Write(fileNumber As Integer, recordNumber As Long, arrayIsDynamic As Boolean,
              stringIsFixedLength As Boolean)
End Interface
