' A short host that does SolidWorks' part, and no more, with the stand-in SolidWorks
' from stubs/. Without arguments or with a revision ("32.0.0" by default) it loads the add-in as
' SolidWorks does at start-up; --register and --unregister do what COM registration does.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Contains("--register") OrElse args.Contains("--unregister") Then
            Dim Registering As Boolean = args.Contains("--register")
            Dim Marker As Type = If(Registering, GetType(ComRegisterFunctionAttribute), GetType(ComUnregisterFunctionAttribute))
            For Each Method As MethodInfo In GetType(AlviRo.SwAddin).GetMethods(BindingFlags.Public Or BindingFlags.Static)
                If Method.IsDefined(Marker, False) Then
                    Method.Invoke(Nothing, New Object() {GetType(AlviRo.SwAddin)})
                    Console.WriteLine(If(Registering, "Registered", "Unregistered") & " the add-in {" & GetType(AlviRo.SwAddin).GUID.ToString() & "} with " & Method.Name & ".")
                End If
            Next
            Return 0
        End If

        Dim Revision As String = If(args.Length > 0, args(0), "32.0.0")
        Dim App As New SldWorks(Revision)
        Dim Addin As New AlviRo.SwAddin
        Dim Loaded As Boolean = Addin.ConnectToSW(App, 1)
        Console.WriteLine("SolidWorks " & Revision & ": ConnectToSW returned " & Loaded & ".")

        Dim Items As New List(Of String)
        For Each DocType As Integer In {0, 3}
            Items.AddRange(CType(App.Frame().GetSubMenus(DocType, "コレクションキットR"), String()))
        Next
        Console.WriteLine("Menu items added: " & If(Items.Count = 0, "none", String.Join(", ", Items)) & ".")
        Console.WriteLine(If(Loaded, "The add-in loaded.", "The add-in did not load."))
        Return If(Loaded, 0, 1)
    End Function
End Module
