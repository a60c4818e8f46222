''' <summary>
''' Registers the shared data-object and file-list types under eight more library-qualified names
''' each. Every class here only inherits VB6DataObject or VB6DataObjectFiles and adds no members, so
''' all behaviour, such as SetData's choice of format or the one-based file indexing, comes from the
''' base class. The VB6Object attribute gives the qualified name, and VB6Translate names the base
''' class. The numeric suffixes 2 to 9 pair the two families by library prefix: VB6DataObject3 and
''' VB6DataObjectFiles3 both use MSComCtl2.
''' </summary>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
<VB6Object("MSComctlLib.DataObject")>
Public Class VB6DataObject2 : Inherits VB6DataObject
End Class

<VB6Translate("VB6DataObject", VB6WarningID.None)>
<VB6Object("MSComCtl2.DataObject")>
Public Class VB6DataObject3 : Inherits VB6DataObject
End Class

<VB6Translate("VB6DataObject", VB6WarningID.None)>
<VB6Object("ComCtl3.DataObject")>
Public Class VB6DataObject4 : Inherits VB6DataObject
End Class

''' <summary>
''' Like every class in this file, it relies on the base SetData. Called without a format, that
''' stores an Image as format 2 and any other value as format 1.
''' </summary>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
<VB6Object("RichTextLib.DataObject")>
Public Class VB6DataObject5 : Inherits VB6DataObject
End Class

<VB6Translate("VB6DataObject", VB6WarningID.None)>
<VB6Object("MSWLess.DataObject")>
Public Class VB6DataObject6 : Inherits VB6DataObject
End Class

<VB6Translate("VB6DataObject", VB6WarningID.None)>
<VB6Object("MSMask.DataObject")>
Public Class VB6DataObject7 : Inherits VB6DataObject
End Class

<VB6Translate("VB6DataObject", VB6WarningID.None)>
<VB6Object("MSDataListLib.DataObject")>
Public Class VB6DataObject8 : Inherits VB6DataObject
End Class

<VB6Translate("VB6DataObject", VB6WarningID.None)>
<VB6Object("TabDlg.DataObject")>
Public Class VB6DataObject9 : Inherits VB6DataObject
End Class

''' <summary>
''' These file-list counterparts keep the base StringCollection storage. Their Item and Remove take
''' one-based indexes, so Item(1) returns the first file name.
''' </summary>
<VB6Object("MSComctlLib.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles2 : Inherits VB6DataObjectFiles
End Class

<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
<VB6Object("MSComCtl2.DataObjectFiles")>
Public Class VB6DataObjectFiles3 : Inherits VB6DataObjectFiles
End Class

<VB6Object("ComCtl3.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles4 : Inherits VB6DataObjectFiles
End Class

<VB6Object("RichTextLib.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles5 : Inherits VB6DataObjectFiles
End Class

<VB6Object("MSWLess.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles6 : Inherits VB6DataObjectFiles
End Class

<VB6Object("MSMask.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles7 : Inherits VB6DataObjectFiles
End Class

<VB6Object("MSDataListLib.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles8 : Inherits VB6DataObjectFiles
End Class

''' <summary>
''' Remove(1) maps to RemoveAt(0), and an index of 0 becomes -1, which the underlying collection
''' rejects with an exception.
''' </summary>
<VB6Object("TabDlg.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles9 : Inherits VB6DataObjectFiles
End Class
