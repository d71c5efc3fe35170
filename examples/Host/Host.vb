''' <summary>
''' Example: plays the host's part for the add-in on the stand-in API in stubs/, and no more. It
''' starts the add-in's IExtensionApplication found in App.dll, makes a new document current, and
''' runs typed lines at a command prompt: a command that App.dll declares, SETVAR name value, or
''' QUIT. After each line the host idles.
''' </summary>
Module Host
    Sub Main()
        Dim addIn = Reflection.Assembly.Load("App").GetTypes()
        Dim start = addIn.Single(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t))
        CType(Activator.CreateInstance(start), IExtensionApplication).Initialize()
        Core.Application.DocumentManager.MdiActiveDocument = New Document()

        Dim commands = (From t In addIn, m In t.GetMethods()
                       From a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                       Select a.GlobalName, Method = m).ToList()

        Do
            Console.Write("Command: ")
            Dim line = Console.ReadLine()
            If line Is Nothing OrElse line.Trim().Equals("QUIT", StringComparison.OrdinalIgnoreCase) Then Exit Do
            Dim words = line.Split({" "c}, 3, StringSplitOptions.RemoveEmptyEntries)
            Try
                If words.Length = 0 Then
                ElseIf words(0).Equals("SETVAR", StringComparison.OrdinalIgnoreCase) AndAlso words.Length = 3 Then
                    Dim number As Integer
                    Dim value = words(2).Trim()
                    Core.Application.SetSystemVariable(words(1), If(Integer.TryParse(value, number), CObj(number), value))
                Else
                    Dim command = commands.FirstOrDefault(Function(c) c.GlobalName.Equals(words(0), StringComparison.OrdinalIgnoreCase))
                    If command Is Nothing Then
                        Console.WriteLine("Unknown command """ & words(0) & """.")
                    Else
                        command.Method.Invoke(Nothing, Nothing)
                    End If
                End If
            Catch ex As System.Exception
                Console.WriteLine("Error: " & If(ex.InnerException, ex).Message)
            End Try
            Core.Application.RaiseIdle()
        Loop
    End Sub
End Module
