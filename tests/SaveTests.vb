''' <summary>
''' Checks the saving command and the version helpers against the host's process-wide state. Each
''' test sets ACADVER or the live colours, reads back what the add-in wrote to the registry or
''' returned, and then deletes or restores what it changed.
''' </summary>
Public Class SaveTests
    <Fact>
    Sub SetOsnapzColors1SavesTheFourNonPlusFieldsOfTheLiveColours()
        DeleteSavedSets()
        SetLiveColors(1000)
        Try
            ' DeleteSavedSets has just removed the key, so the command must recreate it with
            ' exactly the four non-plus names suffixed 1.
            ExtApp.SetOsnapzColors1_Command()
            Using key = Registry.CurrentUser.OpenSubKey(SubKeyName())
                Assert.Equal(NonPlusNames().Select(Function(n) n & "1").OrderBy(Function(n) n), key.GetValueNames().OrderBy(Function(n) n))
                For Each name In NonPlusNames()
                    Assert.Equal(LiveValue(name).ToString(), key.GetValue(name & "1"))
                Next
            End Using
        Finally
            DeleteSavedSets()
        End Try
    End Sub

    <Fact>
    Sub ThisAcadVerMapsTheReleaseToTheKeySuffix()
        Assert.Equal(StringTable.GetString24(), WithAcadVer("23.0", AddressOf ExtApp.thisAcadVer))
        Assert.Equal(StringTable.GetString25(), WithAcadVer("22.1", AddressOf ExtApp.thisAcadVer))
        Assert.Equal(StringTable.GetString25(), WithAcadVer("20.0", AddressOf ExtApp.thisAcadVer))
        ' Release 19.1 gives its major number as the suffix, while 20.0 to 23.0 give table
        ' strings.
        Assert.Equal("19", WithAcadVer("19.1", AddressOf ExtApp.thisAcadVer))
    End Sub

    <Fact>
    Sub ValidCadVersionAcceptsReleasesFromTheGivenOne()
        Assert.True(WithAcadVer("24.0s (LMS Tech)", Function() ExtApp.ValidCadVersion(24.0)))
        Assert.False(WithAcadVer("23.1s (LMS Tech)", Function() ExtApp.ValidCadVersion(24.0)))
        Assert.False(WithAcadVer("R.25", Function() ExtApp.ValidCadVersion(24.0)))
    End Sub
End Class
