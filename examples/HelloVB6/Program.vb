' A program written the way a migrated VB6 program is: Sub Main starts the library and runs
' itself again inside the hidden start-up form's message loop, where it shows the main form.
Module Program

    Sub Main()
        VB6SpecialMethods.InitializeVB6Library(Reflection.Assembly.GetExecutingAssembly(), Process.GetCurrentProcess(), Application.OpenForms, My.Application.Info, "", 0, False)
        If VB6SpecialMethods.InitializeFormChaining6() Then Exit Sub

        Dim frm As New MainForm()
        frm.Show()
    End Sub

End Module
