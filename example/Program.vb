Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Plays the host's part: opens a drawing in the host's stand-in (stubs/SolidWorks), loads the
''' add-in and, when it loads, runs its menu command.
''' Usage: Example [drawing file], sample.drw beside the program by default.
''' </summary>
Module Program

    Function Main(args As String()) As Integer
        Dim FileName As String = If(args.Length > 0, args(0),
                                    IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.drw"))
        Dim swApp As New SldWorks
        Dim Errors As Integer
        Dim Warnings As Integer

        If swApp.OpenDoc6(FileName, swDocumentTypes_e.swDocDRAWING, 0, "", Errors, Warnings) Is Nothing Then
            Console.WriteLine("Could not open " & FileName & " (error " & Errors & ").")
            Return 1
        End If
        Console.WriteLine("Opened " & FileName & ".")

        Dim Addin As New SwAddin
        If Not Addin.ConnectToSW(swApp, 1) Then
            Console.WriteLine("The add-in did not load: the licence check refused it.")
            Return 2
        End If
        For Each MenuItem As String In New List(Of String)(swApp.MenuItems)
            Console.WriteLine("The add-in loaded. Running " & MenuItem & ".")
            swApp.RunMenuItem(MenuItem)
        Next
        Addin.DisconnectFromSW()
        Return 0
    End Function

End Module
