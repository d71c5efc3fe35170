''' <summary>
''' The colour switching, run as the host runs it: the add-in started through Initialize, and the
''' stand-in host's own calls setting system variables, making documents current and idling.
''' </summary>
Public Class SwitchTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, and Start initializes the add-in only on the
    ''' first of them.
    ''' </summary>
    Public Sub New()
        Start()
    End Sub

    Private Shared Sub Switch(colorSet As Integer)
        ' The change event runs the add-in's handler inside this call, so the set is applied
        ' before Switch returns.
        Core.Application.SetSystemVariable(StringTable.GetString21(), colorSet)
    End Sub

    Private Shared Sub Idle()
        Core.Application.RaiseIdle()
    End Sub

    ''' <summary>Switches to colorSet and idles once; returns what the command line got.</summary>
    Private Shared Function SwitchAndIdle(colorSet As Integer) As String
        Return CommandLine(Sub()
                               Switch(colorSet)
                               Idle()
                           End Sub)
    End Function

    ''' <summary>Saves set colorSet with the four non-plus colours first, first + 1, and so on.</summary>
    Private Shared Sub SaveSet(colorSet As Integer, first As Integer)
        Dim names = NonPlusNames()
        For i = 0 To names.Length - 1
            SaveValue(names(i), colorSet, (first + i).ToString())
        Next
    End Sub

    Private Shared Sub AssertLiveSet(first As Integer)
        Dim names = NonPlusNames()
        For i = 0 To names.Length - 1
            Assert.Equal((first + i).ToString(), LiveValue(names(i)).ToString())
        Next
    End Sub

    Private Shared Function Redraws(commandLine As String) As Integer
        ' Splitting on the redraw text gives one more part than it has occurrences: two
        ' occurrences give three parts and a count of 2, and empty output gives 0.
        Return commandLine.Split({StringTable.GetString40()}, StringSplitOptions.None).Length - 1
    End Function

    <Fact>
    Sub SettingTheWatchedVariableAppliesThatSetAndRedrawsOnTheNextIdleOnly()
        SetLiveColors(0)
        SaveSet(7, 500)
        Try
            ' Only the switch is captured here, so the live colours change but no redraw appears
            ' until an idle tick.
            Dim switched = CommandLine(Sub() Switch(7))
            AssertLiveSet(500)
            Assert.Contains(StringTable.GetString26(), switched)
            Assert.Equal(0, Redraws(switched))
            ' Two idles yield one redraw, so a queued redraw is sent once and then cleared.
            Assert.Equal(1, Redraws(CommandLine(Sub()
                                                    Idle()
                                                    Idle()
                                                End Sub)))
        Finally
            DeleteSavedSets()
        End Try
    End Sub

    <Fact>
    Sub ADrawingBecomingCurrentReappliesTheCurrentSetWhenOneIsActive()
        SaveSet(3, 700)
        Try
            SwitchAndIdle(3)
            SetLiveColors(0)
            Dim before = LiveColors()
            ' Making no drawing current raises DocumentBecameCurrent, yet nothing is applied while
            ' none is open.
            CommandLine(Sub() Core.Application.DocumentManager.MdiActiveDocument = Nothing)
            Assert.Equal(before, LiveColors())
            ' With no drawing open, switching only picks the set that the next current one gets.
            SwitchAndIdle(3)
            Assert.Equal(before, LiveColors())
            NewDocumentAndIdle()
            AssertLiveSet(700)
        Finally
            DeleteSavedSets()
            ' The document manager is shared by the process, so later tests need a current drawing
            ' again.
            If Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then Core.Application.DocumentManager.MdiActiveDocument = New Document()
        End Try
    End Sub

    <Fact>
    Sub AFieldWithNoSavedValueKeepsItsCurrentColour()
        SetLiveColors(100)
        Dim names = NonPlusNames()
        Dim before = names.Select(Function(n) LiveValue(n)).ToArray()
        ' Set 5 holds a value for the first name only, and the other three must keep what
        ' SetLiveColors gave them.
        SaveValue(names(0), 5, "900")
        Try
            SwitchAndIdle(5)
            Assert.Equal("900", LiveValue(names(0)).ToString())
            For i = 1 To names.Length - 1
                Assert.Equal(before(i), LiveValue(names(i)))
            Next
        Finally
            DeleteSavedSets()
        End Try
    End Sub

    <Fact>
    Sub NoRedrawIsQueuedWhenNothingDiffers()
        SetLiveColors(100)
        For Each name In NonPlusNames()
            ' Saving the live values as set 4 makes the switch change nothing, so no redraw should
            ' be queued.
            SaveValue(name, 4, LiveValue(name).ToString())
        Next
        Try
            Assert.Equal(0, Redraws(SwitchAndIdle(4)))
        Finally
            DeleteSavedSets()
        End Try
    End Sub

    <Fact>
    Sub NoRedrawIsQueuedWhileTheRedrawVariableIsNotZero()
        SetLiveColors(0)
        SaveSet(2, 300)
        ' With this variable nonzero, the set is still applied but the redraw is withheld; Finally
        ' puts it back to 0 for the other tests.
        Core.Application.SetSystemVariable(StringTable.GetString39(), 1)
        Try
            Dim output = SwitchAndIdle(2)
            AssertLiveSet(300)
            Assert.Equal(0, Redraws(output))
        Finally
            Core.Application.SetSystemVariable(StringTable.GetString39(), 0)
            DeleteSavedSets()
        End Try
    End Sub

    <Fact>
    Sub AStoredNegativeNumberForAnUnsignedColourThrowsOutOfTheHandler()
        ' "-1" cannot become a UInteger, and the OverflowException escapes through
        ' SetSystemVariable because the handler runs inside the event.
        Dim name = NonPlusNames().First(Function(n) FieldFor(n).FieldType Is GetType(UInteger))
        SaveValue(name, 6, "-1")
        Try
            Assert.Throws(Of OverflowException)(Sub() CommandLine(Sub() Switch(6)))
        Finally
            DeleteSavedSets()
        End Try
    End Sub
End Class
