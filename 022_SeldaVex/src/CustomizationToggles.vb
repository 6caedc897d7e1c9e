''' <summary>
''' Manual option-code entry (the OptionCodes customization): whether option codes are bypassed,
''' switched from the main menu by a user with the ManualOptionCodeEntry permission.
''' </summary>
Public Class OptionCodeHandler
    Private Shared instance As New OptionCodeHandler
    Private byPass As Boolean = False

    Public Shared Function getInstance() As OptionCodeHandler
        Return instance
    End Function

    Public ReadOnly Property AccessRequiredForChangeOperation As String = "ManualOptionCodeEntry"

    Public Function GetByPassCurrentStatus() As Boolean
        Return byPass
    End Function

    Public Sub SetByPass(value As Boolean)
        byPass = value
    End Sub
End Class

''' <summary>
''' The GalneLia customization's tank fixture: whether the fixture in use is a tank fixture,
''' switched from the main menu by a user with the GalneLiaEntry permission.
''' </summary>
Public Class SolleRixHandler
    Private Shared instance As New SolleRixHandler
    Private tankFixture As Boolean = False

    Public Shared Function getInstance() As SolleRixHandler
        Return instance
    End Function

    Public ReadOnly Property AccessRequiredForChangeOperation As String = "GalneLiaEntry"

    Public Function IsTankFixture() As Boolean
        Return tankFixture
    End Function

    Public Sub ToggleTankFixture()
        tankFixture = Not tankFixture
    End Sub
End Class

''' <summary>
''' The QUANOTO customization's pilot mode, switched from the main menu by a user with the
''' QUANOTO_PilotMode permission.
''' </summary>
Public Class QUANOTOSpecialtySystems
    Private Shared instance As New QUANOTOSpecialtySystems
    Private pilotMode As Boolean = False

    Public Shared Function getInstance() As QUANOTOSpecialtySystems
        Return instance
    End Function

    Public ReadOnly Property AccessRequiredForChangeOperation As String = "QUANOTO_PilotMode"

    Public Function GetPilotMode() As Boolean
        Return pilotMode
    End Function

    Public Sub SetPilotMode(value As Boolean)
        pilotMode = value
    End Sub
End Class
