' Copies AutoCAD display colors between the application and registry values, keyed by field name
' and a set number. Initialize subscribes two events; when the system variable named by
' GetString21 changes, or a document becomes current, updatecolors reads the four native color
' structures and looks each public field up in the registry under the field's trimmed name plus
' that variable's value, writing the structures back only if something differs. The two commands
' call SetOsnapzColors, which walks the same fields in the same order and stores current values as
' set 0 or 1, the suffix updatecolors later reads. When ColorSchemeDetector.A returns False, both
' paths walk only the first structure and only four names in it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Reflection
Imports ColorInterop
Imports Strings

Namespace OsnapzBG
Partial Public Class ExtApp
    Implements IExtensionApplication

    ''' <summary>
    ''' The host creates this class and calls Initialize once when it loads the add-in.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize
        RegisterEvents()
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    ''' <summary>
    ''' Each call adds another subscription to both events, so it is only called from Initialize.
    ''' </summary>
    Friend Shared Sub RegisterEvents()
        AddHandler Core.Application.SystemVariableChanged, AddressOf AppSysVarChanged
        AddHandler Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf docColDocCur
    End Sub

    Public Shared Sub docColDocCur(senderObj As Object, docColDocActEvtArgs As DocumentCollectionEventArgs)
        ' updatecolors dereferences MdiActiveDocument without a check, so this guard keeps it from
        ' running with no document open.
        If Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            updatecolors()
        End If
    End Sub

    ''' <summary>
    ''' e.Name is upper-cased before the comparison, so it only matches if GetString21 is held in
    ''' upper case. With no active document nothing is applied; docColDocCur applies the set when
    ''' one becomes current. Only AutoCAD runtime exceptions are caught here; any other exception
    ''' from updatecolors leaves this handler.
    ''' </summary>
    Public Shared Sub AppSysVarChanged(sender As Object, e As SystemVariableChangedEventArgs)
        Try
            If e.Name.ToUpper().Equals(StringTable.GetString21()) AndAlso Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
                updatecolors()
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Runtime.Exception encountered: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the version string to a registry subkey segment. The first two characters are parsed,
    ''' e.g. "24.3" gives 24 and returns GetString24, and "21.0" returns GetString25. Below 20 the
    ''' two-character prefix itself is returned. A non-numeric prefix makes CInt throw
    ''' InvalidCastException.
    ''' </summary>
    Public Shared Function thisAcadVer() As String
        Dim ver As String = CStr(Core.Application.GetSystemVariable(StringTable.GetString23()))
        ver = ver.Substring(0, 2)
        If CInt(ver) >= 23 Then
            ver = StringTable.GetString24()
        ElseIf CInt(ver) >= 20 Then
            ver = StringTable.GetString25()
        End If
        Return ver
    End Function

    ''' <summary>
    ''' Reads the current native colors, overlays registry values for the current theme number and
    ''' pushes them back. It needs an active document, whose database opens the transaction.
    ''' </summary>
    Public Shared Sub updatecolors()
        Dim plus As Boolean
        Dim theme As Integer
        Dim c1 As AcColorSettings
        Dim c2 As AcColorSettingsEx
        Dim c3 As AcColorSettingsEx2
        Dim c4 As AcColorSettingsEx3

        Using Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            Try
                plus = ColorSchemeDetector.A()
                If Not plus Then
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(StringTable.GetString26())
                Else
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(StringTable.GetString27())
                End If
                ' This number becomes the suffix of every registry value name read below, so it
                ' selects which saved set (0 or 1 from the commands) is applied.
                theme = CInt(Core.Application.GetSystemVariable(StringTable.GetString21()))

                Dim m1 = GetType(AcColorSettings).GetFields(BindingFlags.Instance Or BindingFlags.Public)
                Dim m2 = GetType(AcColorSettingsEx).GetFields(BindingFlags.Instance Or BindingFlags.Public)
                Dim m3 = GetType(AcColorSettingsEx2).GetFields(BindingFlags.Instance Or BindingFlags.Public)
                Dim m4 = GetType(AcColorSettingsEx3).GetFields(BindingFlags.Instance Or BindingFlags.Public)

                ' Emptied rather than dropped so the loop below still passes four arrays and
                ' structureIndex stays aligned with c1 to c4.
                If Not plus Then
                    m2 = {}
                    m3 = {}
                    m4 = {}
                End If

                'registry hive to check
                Dim hkcu As String = StringTable.GetString28()
                Dim changed As Boolean = False
                Dim cleanName, s As String
                Dim mAcadVer As String = thisAcadVer()

                'Get current colors
                NativeColors.GetCurrentColorsEx3(c1, c2, c3, c4)
                Dim regValue As Object
                Dim structureIndex As Integer = 0

                ' structureIndex counts outer iterations, so array k's fields are always read from
                ' and written to structure k, even when the array is empty.
                For Each fields In {m1, m2, m3, m4}
                    For Each f As FieldInfo In fields
                        s = f.Name
                        cleanName = s
                        ' The original name s is kept for SetFieldValue, while cleanName forms the
                        ' registry value name; e.g. Substring(2) turns dwGfxModelBkColor into
                        ' GfxModelBkColor, read as GfxModelBkColor1 when theme is 1.
                        If s Like StringTable.GetString29() Then
                            cleanName = s.Substring(5)
                        ElseIf s Like StringTable.GetString30() Then
                            cleanName = s.Substring(2)
                        End If

                        ' Reset each pass so a field skipped by the name filter is not handled
                        ' with the previous field's value.
                        regValue = Nothing
                        If Not plus Then
                            If cleanName = StringTable.GetString31() OrElse cleanName = StringTable.GetString32() OrElse cleanName = StringTable.GetString33() OrElse cleanName = StringTable.GetString34() Then
                                ' Registry.GetValue gives Nothing when the key does not exist and
                                ' the supplied default when only the value is missing, so this
                                ' read only tests for presence.
                                regValue = My.Computer.Registry.GetValue(StringTable.GetString35() & hkcu & StringTable.GetString36() & mAcadVer, cleanName & theme.ToString(), StringTable.GetString37())
                            End If
                        Else
                            regValue = My.Computer.Registry.GetValue(StringTable.GetString35() & hkcu & StringTable.GetString36() & mAcadVer, cleanName & theme.ToString(), StringTable.GetString37())
                        End If

                        If regValue IsNot Nothing Then
                            ' Names containing GetString38 go through Integer conversion, all
                            ' others through UInteger, matching how SetOsnapzColors wrote them.
                            If cleanName.Contains(StringTable.GetString38()) Then
                                Dim curInt As Integer
                                If structureIndex = 0 Then
                                    curInt = CInt(f.GetValue(c1))
                                ElseIf structureIndex = 1 Then
                                    curInt = CInt(f.GetValue(c2))
                                ElseIf structureIndex = 2 Then
                                    curInt = CInt(f.GetValue(c3))
                                Else
                                    curInt = CInt(f.GetValue(c4))
                                End If
                                ' The current value is the default, so a missing value name yields
                                ' no change. Val reads the leading number of the stored string,
                                ' and CInt throws OverflowException for values outside Integer
                                ' range, which the Catch below does not take.
                                Dim newInt As Integer = CInt(Val(My.Computer.Registry.GetValue(StringTable.GetString35() & hkcu & StringTable.GetString36() & mAcadVer, cleanName & theme.ToString(), curInt.ToString())))
                                ' Only a real difference sets changed, so an unchanged set never
                                ' triggers the native write or the queued string.
                                If newInt <> curInt Then
                                    changed = True
                                    If structureIndex = 0 Then
                                        c1 = SetFieldValue(c1, s, newInt)
                                    ElseIf structureIndex = 1 Then
                                        c2 = SetFieldValue(c2, s, newInt)
                                    ElseIf structureIndex = 2 Then
                                        c3 = SetFieldValue(c3, s, newInt)
                                    Else
                                        c4 = SetFieldValue(c4, s, newInt)
                                    End If
                                End If
                            Else
                                Dim curUInt As UInteger
                                If structureIndex = 0 Then
                                    curUInt = CUInt(f.GetValue(c1))
                                ElseIf structureIndex = 1 Then
                                    curUInt = CUInt(f.GetValue(c2))
                                ElseIf structureIndex = 2 Then
                                    curUInt = CUInt(f.GetValue(c3))
                                Else
                                    curUInt = CUInt(f.GetValue(c4))
                                End If
                                ' Same re-read as the Integer branch; a negative or too-large
                                ' number makes CUInt throw OverflowException.
                                Dim newUInt As UInteger = CUInt(Val(My.Computer.Registry.GetValue(StringTable.GetString35() & hkcu & StringTable.GetString36() & mAcadVer, cleanName & theme.ToString(), curUInt.ToString())))
                                If newUInt <> curUInt Then
                                    changed = True
                                    If structureIndex = 0 Then
                                        c1 = SetFieldValue(c1, s, newUInt)
                                    ElseIf structureIndex = 1 Then
                                        c2 = SetFieldValue(c2, s, newUInt)
                                    ElseIf structureIndex = 2 Then
                                        c3 = SetFieldValue(c3, s, newUInt)
                                    Else
                                        c4 = SetFieldValue(c4, s, newUInt)
                                    End If
                                End If
                            End If
                        End If
                    Next
                    structureIndex += 1
                Next

                ' All four structures go back together because SetCurrentColorsEx3 takes the whole
                ' set, including ones the loop left untouched.
                If changed Then
                    NativeColors.SetCurrentColorsEx3(c1, c2, c3, c4)
                    ' When this system variable is 0, GetString40 is queued for the next idle
                    ' moment instead of being sent inside this handler.
                    If Core.Application.GetSystemVariable(StringTable.GetString39()) = 0 Then
                        AddHandler Core.Application.Idle, AddressOf Application_Idle
                    End If
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("Runtime.Exception encountered: " & ex.Message)
            End Try
        End Using
    End Sub

    Private Shared Sub Application_Idle(sender As Object, e As EventArgs)
        ' Unsubscribing first makes the handler run once per AddHandler in updatecolors.
        RemoveHandler Core.Application.Idle, AddressOf Application_Idle
        If Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(StringTable.GetString40(), False, False, False)
        End If
    End Sub

    ''' <summary>
    ''' FieldInfo.SetValue on an unboxed structure would change a temporary copy, so the value is
    ''' set on one boxed copy and that box is unboxed into the result. The ByRef argument itself is
    ''' left as it was; callers assign the return value. On NotSupportedException the result is a
    ''' default structure with every field zero.
    ''' </summary>
    Private Shared Function SetFieldValue(ByRef settings As AcColorSettings, fieldName As String, value As Object) As AcColorSettings
        Dim result As AcColorSettings
        Dim boxed As ValueType = settings
        Dim fi As FieldInfo = boxed.GetType().GetField(fieldName)
        Try
            fi.SetValue(boxed, value)
            result = CType(boxed, AcColorSettings)
        Catch ex As NotSupportedException
            result = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same box, set and unbox sequence as the AcColorSettings overload.
    ''' </summary>
    Private Shared Function SetFieldValue(ByRef settings As AcColorSettingsEx, fieldName As String, value As Object) As AcColorSettingsEx
        Dim result As AcColorSettingsEx
        Dim boxed As ValueType = settings
        Dim fi As FieldInfo = boxed.GetType().GetField(fieldName)
        Try
            fi.SetValue(boxed, value)
            result = CType(boxed, AcColorSettingsEx)
        Catch ex As NotSupportedException
            result = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same box, set and unbox sequence as the AcColorSettings overload.
    ''' </summary>
    Private Shared Function SetFieldValue(ByRef settings As AcColorSettingsEx2, fieldName As String, value As Object) As AcColorSettingsEx2
        Dim result As AcColorSettingsEx2
        Dim boxed As ValueType = settings
        Dim fi As FieldInfo = boxed.GetType().GetField(fieldName)
        Try
            fi.SetValue(boxed, value)
            result = CType(boxed, AcColorSettingsEx2)
        Catch ex As NotSupportedException
            result = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same box, set and unbox sequence as the AcColorSettings overload.
    ''' </summary>
    Private Shared Function SetFieldValue(ByRef settings As AcColorSettingsEx3, fieldName As String, value As Object) As AcColorSettingsEx3
        Dim result As AcColorSettingsEx3
        Dim boxed As ValueType = settings
        Dim fi As FieldInfo = boxed.GetType().GetField(fieldName)
        Try
            fi.SetValue(boxed, value)
            result = CType(boxed, AcColorSettingsEx3)
        Catch ex As NotSupportedException
            result = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' True only when the first four characters of acadver parse as a number no less than
    ''' minversion; e.g. "24.3" against 24.0 gives True. A Nothing value or unparsable text gives
    ''' False. A string shorter than four characters throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function ValidCadVersion(minversion As Double) As Boolean
        Dim retVal As Boolean = False
        Dim ver As Object = Application.GetSystemVariable("acadver")
        If ver IsNot Nothing Then
            Dim str As String = ver.ToString
            Dim varD As Double
            If Double.TryParse(str.Substring(0, 4), varD) Then
                If varD >= minversion Then retVal = True
            End If
        End If
        Return retVal
    End Function

    ''' <summary>Command that saves the current colors to the registry as color set 0
    ''' </summary>
    <CommandMethod("JTBWPLUGINS", "SetOsnapzColors0", CommandFlags.Transparent)>
    Public Shared Sub SetOsnapzColors0_Command()
        SetOsnapzColors(0)
    End Sub


    ''' <summary>Command that saves the current colors to the registry as color set 1
    ''' </summary>
    <CommandMethod("JTBWPLUGINS", "SetOsnapzColors1", CommandFlags.Transparent)>
    Public Shared Sub SetOsnapzColors1_Command()
        SetOsnapzColors(1)
    End Sub

    ''' <summary>
    ''' Writes every current color into registry value names ending in bkgd, the suffix updatecolors
    ''' later matches against its theme number. Values are stored as decimal strings, which
    ''' updatecolors reads back through Val.
    ''' </summary>
    Private Shared Sub SetOsnapzColors(bkgd As Integer)
        If Not ValidCadVersion(24.0) Then
            System.Windows.Forms.MessageBox.Show("This option is only for AutoCAD version 2021 and higher", "Unavailable", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim c1 As AcColorSettings
        Dim c2 As AcColorSettingsEx
        Dim c3 As AcColorSettingsEx2
        Dim c4 As AcColorSettingsEx3

        Try
            Dim m1 = GetType(AcColorSettings).GetFields(BindingFlags.Instance Or BindingFlags.Public)
            Dim m2 = GetType(AcColorSettingsEx).GetFields(BindingFlags.Instance Or BindingFlags.Public)
            Dim m3 = GetType(AcColorSettingsEx2).GetFields(BindingFlags.Instance Or BindingFlags.Public)
            Dim m4 = GetType(AcColorSettingsEx3).GetFields(BindingFlags.Instance Or BindingFlags.Public)

            'Get current AutoCAD version
            Dim mAcadVer As String = thisAcadVer()

            ' The same check as in updatecolors decides which fields are saved, so a save and a
            ' later load in the same mode cover the same names.
            Dim plus = ColorSchemeDetector.A()

            If Not plus Then
                m2 = {}
                m3 = {}
                m4 = {}
            End If

            'registry hive to check
            Dim hkcu As String = StringTable.GetString28()

            'Get current colors
            NativeColors.GetCurrentColorsEx3(c1, c2, c3, c4)

            Dim structureIndex = 0
            'Index of the settings structure
            For Each fields In {m1, m2, m3, m4}
                For Each f As FieldInfo In fields
                    'Get current Name and CleanName
                    Dim s = f.Name
                    ' Unlike updatecolors, s itself is overwritten with the trimmed name, since no
                    ' SetFieldValue call needs the original here.
                    If s Like StringTable.GetString29() Then
                        s = s.Substring(5)
                    ElseIf s Like StringTable.GetString30() Then
                        s = s.Substring(2)
                    End If

                    ' Names outside the four allowed ones in this mode become the GetString44
                    ' marker, which the next test skips.
                    If Not plus AndAlso s <> StringTable.GetString31() AndAlso s <> StringTable.GetString32() AndAlso s <> StringTable.GetString33() AndAlso s <> StringTable.GetString34() Then
                        s = StringTable.GetString44()
                    End If

                    If s <> StringTable.GetString44() Then
                        If s.Contains(StringTable.GetString38()) Then
                            Dim intValue As Integer
                            If structureIndex = 0 Then
                                intValue = CInt(f.GetValue(c1))
                            ElseIf structureIndex = 1 Then
                                intValue = CInt(f.GetValue(c2))
                            ElseIf structureIndex = 2 Then
                                intValue = CInt(f.GetValue(c3))
                            Else
                                intValue = CInt(f.GetValue(c4))
                            End If
                            ' Registry.SetValue creates the key if it does not exist, so the first
                            ' save of a set needs no setup.
                            My.Computer.Registry.SetValue(StringTable.GetString35() & hkcu & StringTable.GetString36() & mAcadVer, s & bkgd.ToString(), intValue.ToString())
                        Else
                            Dim uintValue As UInteger
                            If structureIndex = 0 Then
                                uintValue = CUInt(f.GetValue(c1))
                            ElseIf structureIndex = 1 Then
                                uintValue = CUInt(f.GetValue(c2))
                            ElseIf structureIndex = 2 Then
                                uintValue = CUInt(f.GetValue(c3))
                            Else
                                uintValue = CUInt(f.GetValue(c4))
                            End If
                            My.Computer.Registry.SetValue(StringTable.GetString35() & hkcu & StringTable.GetString36() & mAcadVer, s & bkgd.ToString(), uintValue.ToString())
                        End If
                    End If
                Next
                ' Advanced once per array, including empty ones, so structureIndex stays matched
                ' to c1 to c4.
                structureIndex += 1
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Runtime.Exception encountered: " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
