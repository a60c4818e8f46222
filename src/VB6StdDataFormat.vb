Imports System.EnterpriseServices

''' <summary>
''' A standard data format VB6 event
''' </summary>
Public Delegate Sub VB6StdDataFormatEventHandler(ByVal DataValue As VB6StdDataValue)
