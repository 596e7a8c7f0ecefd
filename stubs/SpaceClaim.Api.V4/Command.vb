' Stand-in for the CAD program's API (SpaceClaim.Api.V4): a named command that the host shows on its ribbon.
Imports System.Collections.Generic
Imports System.Drawing

Namespace SpaceClaim.Api.V4

    Public MustInherit Class AddInBase
    End Class

    Public Class Command
        Private Shared ReadOnly commands As New Dictionary(Of String, Command)

        Public Property Text As String
        Public Property Hint As String
        Public Property Image As Image
        Public Property IsEnabled As Boolean = True

        Public Event Updating As EventHandler
        Public Event Executing As EventHandler

        ''' <summary>Makes the command and keeps it under its name, in place of one made before.</summary>
        Public Shared Function Create(name As String) As Command
            Dim command As New Command
            commands(name) = command
            Return command
        End Function

        ''' <summary>For the host: the command of that name, or Nothing.</summary>
        Public Shared Function GetCommand(name As String) As Command
            Dim command As Command = Nothing
            commands.TryGetValue(name, command)
            Return command
        End Function

        ''' <summary>For the host: lets the handlers set IsEnabled, then returns it.</summary>
        Public Function Update() As Boolean
            RaiseEvent Updating(Me, EventArgs.Empty)
            Return IsEnabled
        End Function

        ''' <summary>For the host: runs the command.</summary>
        Public Sub Execute()
            RaiseEvent Executing(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
