' The Encoder object supports a single method, named EncodeScriptFile(), used to package the scripts and make them resistant to editing.
<VB6Object("Scripting.Encoder", DefaultMember:="Item")>
Public Class VB6ScriptEncoder

    <VB6Annotation(WarningID:=VB6WarningID.Encoder_EncodeScriptFile)>
    <Obsolete("The EncodeScriptFile method isn't supported and always throw an exception.")>
    Public Function EncodeScriptFile(ByVal szExt As String, ByVal bstrStreamIn As String, ByVal cFlags As Integer, ByVal bstrDefaultLang As String) As String
        ' No encoded text is ever produced. Nothing is returned only if UnsupportedMember does
        ' not throw.
        VB6Errors.UnsupportedMember(Me, "The EncodeScriptFile method isn't supported and always throw an exception.")
        Return Nothing
    End Function

End Class
