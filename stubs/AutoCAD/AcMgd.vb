' Stand-in for the host's managed API (AutoCAD is not to be had here): only the members that the
' add-in in src/ calls, plus the few that the example and the tests need to play the host
' (SetSystemVariable, the MdiActiveDocument setter and RaiseIdle). Like the host's, its state is
' static and shared by the whole process.

Namespace Autodesk.AutoCAD.Runtime
    ''' <summary>The class of an add-in that the host creates on load, calling Initialize.</summary>
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public Enum CommandFlags
        Transparent = 1
    End Enum

    ''' <summary>Declares a command; the host finds it by reflection and runs it by GlobalName.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public Class CommandMethodAttribute
        Inherits Attribute

        Public Sub New(groupName As String, globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName
        End Sub

        Public ReadOnly Property GlobalName As String
    End Class

    Public Class Exception
        Inherits System.Exception
    End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices
    Public Class SystemVariableChangedEventArgs
        Inherits EventArgs

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
    End Class

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
    End Class

    Public Class Document
        Public ReadOnly Property Database As New DatabaseServices.Database()
        Public ReadOnly Property Editor As New EditorInput.Editor()

        ''' <summary>Writes the string that the host would execute, as the command line.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            Console.WriteLine(command)
        End Sub
    End Class

    Public Class DocumentCollection
        Private activeDocument As Document

        Public Event DocumentBecameCurrent As EventHandler(Of DocumentCollectionEventArgs)

        ''' <summary>Setting it, to Nothing too, raises DocumentBecameCurrent.</summary>
        Public Property MdiActiveDocument As Document
            Get
                Return activeDocument
            End Get
            Set(value As Document)
                activeDocument = value
                RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs())
            End Set
        End Property
    End Class

    Public NotInheritable Class Application
        Public Shared Function GetSystemVariable(name As String) As Object
            Return Core.Application.GetSystemVariable(name)
        End Function
    End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core
    Public NotInheritable Class Application
        ' Names are case-insensitive, as the host's are. ACADVER starts at a release that the
        ' add-in's version check accepts; a variable never set reads as Nothing.
        Private Shared ReadOnly variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"ACADVER", "24.3s (LMS Tech)"}}

        Public Shared ReadOnly Property DocumentManager As New DocumentCollection()

        Public Shared Event SystemVariableChanged As EventHandler(Of SystemVariableChangedEventArgs)
        Public Shared Event Idle As EventHandler

        Public Shared Function GetSystemVariable(name As String) As Object
            Dim value As Object = Nothing
            variables.TryGetValue(name, value)
            Return value
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            variables(name) = value
            RaiseEvent SystemVariableChanged(Nothing, New SystemVariableChangedEventArgs(name))
        End Sub

        ''' <summary>The host's idle tick, raised by whoever plays the host.</summary>
        Public Shared Sub RaiseIdle()
            RaiseEvent Idle(Nothing, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Class Database
        Public ReadOnly Property TransactionManager As New TransactionManager()
    End Class

    Public Class TransactionManager
        Public Function StartTransaction() As Transaction
            Return New Transaction()
        End Function
    End Class

    Public Class Transaction
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.EditorInput
    Public Class Editor
        ''' <summary>Writes to the console, as the command line.</summary>
        Public Sub WriteMessage(message As String)
            Console.WriteLine(message)
        End Sub
    End Class
End Namespace
