' Sub Main runs twice: first it starts the message loop, then it runs inside it and shows a
' form that unloads itself once active. With the argument "show", Show starts the loop itself.
' Each step is written to the console.
Module Program

    Sub Main()
        Console.WriteLine("Main")
        VB6SpecialMethods.InitializeVB6Library(Reflection.Assembly.GetExecutingAssembly(), Process.GetCurrentProcess(), Application.OpenForms, My.Application.Info, "", 0, False)
        If Environment.GetCommandLineArgs().Contains("show") Then
            Dim direct As New StartForm()
            direct.Show()
            Console.WriteLine("End")
            Exit Sub
        End If
        If VB6SpecialMethods.InitializeFormChaining6() Then
            Console.WriteLine("End")
            Exit Sub
        End If
        Dim frm As New StartForm()
        If Environment.GetCommandLineArgs().Contains("dialog") Then
            ' After a modal form, Show runs the next form in the same loop and returns at once.
            Dim dialog As New StartForm()
            dialog.Show(1)
            frm.Show()
            Console.WriteLine("Shown")
            Exit Sub
        End If
        frm.Show()
    End Sub

End Module

Public Class StartForm
    Inherits VB6Form

    Private Sub StartForm_Load() Handles Me.Load
        Console.WriteLine("Load")
    End Sub

    Private Sub StartForm_Activate() Handles Me.Activate
        Console.WriteLine("Activate")
        BeginInvoke(New Action(Sub() VB6Methods.Unload6(Me)))
    End Sub

    Private Sub StartForm_QueryUnload(ByRef cancel As Short, ByRef unloadMode As Short) Handles Me.QueryUnload
        Console.WriteLine("QueryUnload " & unloadMode)
    End Sub

    Private Sub StartForm_Unload(ByRef cancel As Short) Handles Me.Unload
        Console.WriteLine("Unload")
    End Sub

End Class
