<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the host's part for the tests: the stand-in host is process-wide, so the add-in is
''' started once, and every test deletes the colour sets it saved.
''' </summary>
Module TestHost
    Private started As Boolean

    Sub Start()
        If Not started Then
            started = True
            CType(New ExtApp(), IExtensionApplication).Initialize()
            ' Idles once, so that a redraw queued for a set saved before the tests is sent now.
            NewDocumentAndIdle()
        End If
    End Sub

    ''' <summary>Makes a new document current and idles once; returns what the command line got.</summary>
    Function NewDocumentAndIdle() As String
        Return CommandLine(Sub()
                               Core.Application.DocumentManager.MdiActiveDocument = New Document()
                               Core.Application.RaiseIdle()
                           End Sub)
    End Function

    ''' <summary>The four fields saved and applied in the non-plus mode, by their saved names.</summary>
    Function NonPlusNames() As String()
        Return {StringTable.GetString31(), StringTable.GetString32(), StringTable.GetString33(), StringTable.GetString34()}
    End Function

    Function FieldFor(savedName As String) As Reflection.FieldInfo
        Return GetType(ExtApp.AcColorSettings).GetFields().Single(Function(f) f.Name.EndsWith(savedName))
    End Function

    Function KeyName() As String
        Return StringTable.GetString35() & StringTable.GetString28() & StringTable.GetString36() & ExtApp.thisAcadVer()
    End Function

    Sub SaveValue(savedName As String, colorSet As Integer, value As String)
        Registry.SetValue(KeyName(), savedName & colorSet, value)
    End Sub

    ''' <summary>The key below HKEY_CURRENT_USER, without the hive that KeyName starts with.</summary>
    Function SubKeyName() As String
        Dim name = KeyName()
        Return name.Substring(name.IndexOf("\"c) + 1)
    End Function

    Sub DeleteSavedSets()
        Registry.CurrentUser.DeleteSubKeyTree(SubKeyName(), False)
    End Sub

    Function LiveColors() As ExtApp.AcColorSettings
        Dim c1 As ExtApp.AcColorSettings
        NativeColors.GetCurrentColorsEx3(c1, New ExtApp.AcColorSettingsEx(), New ExtApp.AcColorSettingsEx2(), New ExtApp.AcColorSettingsEx3())
        Return c1
    End Function

    Function LiveValue(savedName As String) As Object
        Return FieldFor(savedName).GetValue(LiveColors())
    End Function

    ''' <summary>Sets the live colours: field i of AcColorSettings to first + i, the other structures to zero.</summary>
    Sub SetLiveColors(first As Integer)
        Dim boxed As ValueType = New ExtApp.AcColorSettings()
        Dim fields = GetType(ExtApp.AcColorSettings).GetFields()
        For i = 0 To fields.Length - 1
            fields(i).SetValue(boxed, Convert.ChangeType(first + i, fields(i).FieldType))
        Next
        NativeColors.SetCurrentColorsEx3(CType(boxed, ExtApp.AcColorSettings), New ExtApp.AcColorSettingsEx(), New ExtApp.AcColorSettingsEx2(), New ExtApp.AcColorSettingsEx3())
    End Sub

    ''' <summary>Runs the action and returns what it wrote to the command line.</summary>
    Function CommandLine(action As Action) As String
        Dim previous = Console.Out
        Dim writer As New IO.StringWriter()
        Console.SetOut(writer)
        Try
            action()
        Finally
            Console.SetOut(previous)
        End Try
        Return writer.ToString()
    End Function

    Function WithAcadVer(Of T)(version As String, read As Func(Of T)) As T
        Dim previous = Core.Application.GetSystemVariable("ACADVER")
        Core.Application.SetSystemVariable("ACADVER", version)
        Try
            Return read()
        Finally
            Core.Application.SetSystemVariable("ACADVER", previous)
        End Try
    End Function
End Module
